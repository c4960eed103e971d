' Builds a customer statement into a temporary Access table and then opens a report form over it.
' MoveAC reads rows of ACC_D_E, left-joined to Stock_F, for the chosen account, period and
' filters. It works out an opening balance from earlier rows and hands each period row to
' Add_To_Ti, which appends one or more statement rows and carries a running balance in the shared
' field Rased. Depending on Check02 and Check03, a row can also be expanded into its item lines
' from Stock_G. With Check19 set, the same rows are gathered from a chain of older databases into
' a second temporary table, and the remaining handlers look up codes, keep the currency lists in
' step and pass the options on when CmdOk is pressed.
Imports ADODB
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Public Class FrmIAE2
    ''' <summary>
    ''' Set from the Date column of the account's ACC_A row in SCode_TextChanged; when Check16 is
    ''' set, MoveAC moves FDate to this value before it queries.
    ''' </summary>
    Dim DDT As Date
    ''' <summary>
    ''' Scratch DataSet shared by the code lookups, the Check14 sub-account read and the item-line
    ''' loads in Add_To_Ti. Each user clears its table after reading, because a Fill into an
    ''' existing table of the same name appends rows to it.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Running balance in the currency chosen in SMoney, carried from one Add_To_Ti call to the
    ''' next; a positive value is written as "Debit" and a negative one as "Credit". MoveAC resets
    ''' it to zero before each database it reads.
    ''' </summary>
    Dim Rased As Double
    ''' <summary>
    ''' Factor that converts an entry's amounts from its own currency into the chosen one,
    ''' recomputed for each row as a ratio of SolM and the entry's E_SolM.
    ''' </summary>
    Dim R1 As Double
    ''' <summary>
    ''' Holds every matching row with no date bounds and no E_Abeer condition; it is used only to
    ''' sum the opening balance and is cleared straight afterwards.
    ''' </summary>
    Dim DT1 As New DataTable
    ''' <summary>
    ''' Holds the rows inside the period (in the Check19 loop, all matching rows of one older
    ''' database); Add_To_Ti reads it by the row index X.
    ''' </summary>
    Dim DT2 As New DataTable
    ''' <summary>
    ''' Replaced for each item-line query in Add_To_Ti; only the adapter that matches DatabaseType
    ''' is used.
    ''' </summary>
    Dim Adapt As New SqlDataAdapter
    ''' <summary>
    ''' Recordset on the temporary statement table; every row Add_To_Ti writes goes through AddNew
    ''' and Update on it, so it has to be open before any call to Add_To_Ti.
    ''' </summary>
    Dim TDataRc As New ADODB.Recordset
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' Number of the account found for SCode, or 0 when no account matches; it is written only into
    ''' the opening-balance row.
    ''' </summary>
    Dim NumCode As Integer
    ''' <summary>
    ''' Count of rows written so far, stored in each row's Number field and shown in the title bar;
    ''' it is incremented before AddNew, so numbering starts at 1 after a reset to 0.
    ''' </summary>
    Dim CN As Integer
    ''' <summary>
    ''' ACC_D_E.Number of the previous row handled in the main loop. A row whose Number differs from
    ''' it is treated as the first row of a new Number, which is the only place where item lines are
    ''' expanded.
    ''' </summary>
    Dim LastInv As Integer
    ''' <summary>
    ''' S1 to S3 hold WHERE fragments built in MoveAC: S1 is the account condition in parentheses,
    ''' S2 the optional E_Abeer condition, and S3 every other filter, each piece starting with " And
    ''' ".
    ''' </summary>
    Dim S1 As String
    Dim S2 As String
    Dim S3 As String
    ''' <summary>
    ''' S4 and S5 name the amount and unit-price columns of the item lines, and S6 and S7 the item
    ''' table and its extra condition; all four are set inside Add_To_Ti.
    ''' </summary>
    Dim S4 As String
    Dim S5 As String
    Dim S6 As String
    Dim S7 As String
    ''' <summary>
    ''' IsView is true only on the first row of a new Number while Check02 is set, and it also
    ''' selects the NoteA source in Add_To_Ti. IsInvoice marks that first row under Check03. When
    ''' IsLast is true, item-line rows store NumInv 0.
    ''' </summary>
    Dim IsView As Boolean
    Dim IsLast As Boolean
    Dim IsInvoice As Boolean
    ''' <summary>
    ''' Hidden lists filled in step with SMoney, so that the same index gives a currency's RMoney
    ''' text and its SolM value; SMoney_SelectedIndexChanged reads them.
    ''' </summary>
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox
    ''' <summary>
    ''' Appends statement rows to TDataRc for DT2 row X, with the kind chosen by Sam. 0 writes the
    ''' opening-balance row from Rased; 1 or 5 writes one row and adds its amount to Rased; 2 and 3
    ''' load the item lines of the row's NumInv and write one Detail row per line. Old selects the
    ''' older-database connections for that load. Every row sets each field of the table, and On
    ''' Error Resume Next sends a failing assignment on to the next statement instead of abandoning
    ''' the row.
    ''' </summary>
    Private Sub Add_To_Ti(ByVal Sam As Byte, ByVal X As Integer, ByVal Old As Boolean)
        On Error Resume Next
        Dim I As Integer
        With TDataRc
            ' Opening-balance row: Code 20 and NoteA "Open Balance", with the amount placed on
            ' Maden or Daen by the sign of Rased. For example, Rased -35.678 with Users_Digits 2
            ' gives SRased "Credit", Daen 35.68, Rased 35.68 and Maden 0.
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
                If Rased > 0 Then
                    .Fields("SRased").Value = "Debit"
                    .Fields("Maden").Value = System.Math.Round(Rased, Users_Digits)
                    .Fields("Rased").Value = System.Math.Round(Rased, Users_Digits)
                End If
                If Rased < 0 Then
                    .Fields("SRased").Value = "Credit"
                    .Fields("Daen").Value = System.Math.Round(System.Math.Abs(Rased), Users_Digits)
                    .Fields("Rased").Value = System.Math.Round(System.Math.Abs(Rased), Users_Digits)
                End If
                ' Rased is already in the chosen currency at this point, so the row takes the
                ' form's currency values instead of any entry's values.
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
                .Fields("IsInvoice").Value = False
                .Update()
                Me.Text = "Customer Statement ..." & CN
            ElseIf Sam = 1 Or Sam = 5 Then
                .AddNew()
                CN += 1
                .Fields("Number").Value = CN
                .Fields("NumRec").Value = DT2.Rows(X)("ACC_D_E.NumB").ToString
                ' Val gives 0 both for a zero and for a non-numeric NumInv; in either case the
                ' row's own ACC_D_E.Number is stored instead, so NumInv is filled on every row.
                If Val(DT2.Rows(X)("ACC_D_E.NumInv").ToString) = 0 Then
                    .Fields("NumInv").Value = DT2.Rows(X)("ACC_D_E.Number").ToString
                Else
                    .Fields("NumInv").Value = DT2.Rows(X)("ACC_D_E.NumInv").ToString
                End If
                .Fields("RecInv").Value = DT2.Rows(X)("ACC_D_E.NumRec").ToString
                .Fields("NoInv").Value = DT2.Rows(X)("ACC_D_E.NoInvE").ToString
                .Fields("Code").Value = DT2.Rows(X)("ACC_D_E.Code").ToString
                .Fields("Date").Value = DT2.Rows(X)("E_Date").ToString
                ' The test compares text, so an entry is copied unchanged only when its E_Money
                ' text is exactly the currency in SMoney; every other entry goes through the
                ' conversion below.
                If DT2.Rows(X)("E_Money").ToString = SMoney.Text Then
                    Rased += Val(DT2.Rows(X)("E_Maden").ToString) - Val(DT2.Rows(X)("E_Daen").ToString)
                    .Fields("Maden").Value = DT2.Rows(X)("E_Maden").ToString
                    .Fields("Daen").Value = DT2.Rows(X)("E_Daen").ToString
                    .Fields("Money").Value = SMoney.Text
                    .Fields("RMoney").Value = RMoney.Text
                    .Fields("SolM").Value = Val(SolM.Text)
                Else
                    ' Users_Check(33) decides which way round the ratio is taken. For example,
                    ' with SolM 2 and E_SolM 4, R1 is 4 / 2 = 2 when the check is set and 2 / 4 =
                    ' 0.5 when it is not, so an entry with Maden 100 and Daen 0 adds 200 or 50 to
                    ' Rased.
                    If Users_Check(33) Then
                        R1 = Val(DT2.Rows(X)("E_SolM").ToString) / Val(SolM.Text)
                    Else
                        R1 = Val(SolM.Text) / Val(DT2.Rows(X)("E_SolM").ToString)
                    End If
                    Rased += (Val(DT2.Rows(X)("E_Maden").ToString) - Val(DT2.Rows(X)("E_Daen").ToString)) * R1
                    ' Under "Different" the row keeps the entry's own currency and unconverted
                    ' amounts, while Rased still accumulates the converted value, so the balance
                    ' column and the row amounts can be in different currencies.
                    If SMoney.Text = "Different" Then
                        .Fields("Maden").Value = DT2.Rows(X)("E_Maden").ToString
                        .Fields("Daen").Value = DT2.Rows(X)("E_Daen").ToString
                        .Fields("Money").Value = DT2.Rows(X)("E_Money").ToString
                        .Fields("RMoney").Value = DT2.Rows(X)("E_RMoney").ToString
                        .Fields("SolM").Value = DT2.Rows(X)("E_SolM").ToString
                    Else
                        ' Otherwise the amounts are converted and rounded row by row. Rased keeps
                        ' the unrounded sum, so the rounded row amounts need not add up exactly to
                        ' the rounded balance.
                        .Fields("Maden").Value = System.Math.Round(Val(DT2.Rows(X)("E_Maden").ToString) * R1, Users_Digits)
                        .Fields("Daen").Value = System.Math.Round(Val(DT2.Rows(X)("E_Daen").ToString) * R1, Users_Digits)
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                    End If
                End If
                ' Reset first so that a balance of exactly 0 is stored as 0 with an empty SRased.
                .Fields("Rased").Value = 0
                .Fields("SRased").Value = ""
                If Rased > 0 Then
                    .Fields("SRased").Value = "Debit"
                    .Fields("Rased").Value = System.Math.Round(Rased, Users_Digits)
                End If
                If Rased < 0 Then
                    .Fields("SRased").Value = "Credit"
                    .Fields("Rased").Value = System.Math.Round(System.Math.Abs(Rased), Users_Digits)
                End If
                .Fields("CodeA").Value = DT2.Rows(X)("E_Code").ToString
                .Fields("NameA").Value = DT2.Rows(X)("ACC_D_E.Name").ToString
                .Fields("NumCodeA").Value = DT2.Rows(X)("ACC_D_E.NumCode").ToString
                ' For the first row of a Number under Check02, the ACC_D_E note is shown unless it
                ' is empty or the row's Code is 2, in which case E_Note is used; every other row
                ' shows E_Note.
                If IsView Then
                    If DT2.Rows(X)("ACC_D_E.Note").ToString = "" Or .Fields("Code").Value = 2 Then
                        .Fields("NoteA").Value = DT2.Rows(X)("E_Note").ToString
                    Else
                        .Fields("NoteA").Value = DT2.Rows(X)("ACC_D_E.Note").ToString
                    End If
                Else
                    .Fields("NoteA").Value = DT2.Rows(X)("E_Note").ToString
                End If
                ' Rows with Code up to 2 carry no customer. For higher codes, when the row's
                ' E_Code is the statement account itself, the Stock_F customer columns are used;
                ' for any other account, such as one added through Check14, Stock_F's NumCode,
                ' Code and Name are used instead.
                If .Fields("Code").Value <= 2 Then
                    .Fields("CCode").Value = ""
                    .Fields("NCustomer").Value = 0
                    .Fields("Customer").Value = ""
                Else
                    If .Fields("CodeA").Value = SCode.Text Then
                        .Fields("NCustomer").Value = DT2.Rows(X)("Stock_F.NCustomer").ToString
                        .Fields("CCode").Value = DT2.Rows(X)("Stock_F.CCode").ToString
                        .Fields("Customer").Value = DT2.Rows(X)("Stock_F.Customer").ToString
                    Else
                        .Fields("NCustomer").Value = DT2.Rows(X)("Stock_F.NumCode").ToString
                        .Fields("CCode").Value = DT2.Rows(X)("Stock_F.Code").ToString
                        .Fields("Customer").Value = DT2.Rows(X)("Stock_F.Name").ToString
                    End If
                End If
                .Fields("Pay").Value = DT2.Rows(X)("Pay").ToString
                .Fields("SalesMan").Value = DT2.Rows(X)("SalesMan").ToString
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
                .Fields("SSend").Value = DT2.Rows(X)("ACC_D_E.SSendE").ToString
                .Fields("Date1").Value = ""
                .Fields("Date2").Value = ""
                .Fields("IsView").Value = IsView
                .Fields("IsInvoice").Value = IsInvoice
                ' The three cheque-related fields are filled from ACC_D_E's CCode, Customer and
                ' NCustomer columns, not from Stock_F; the item branches below leave them empty.
                .Fields("TDate").Value = DT2.Rows(X)("ACC_D_E.CCode").ToString
                .Fields("Cheque").Value = DT2.Rows(X)("ACC_D_E.Customer").ToString
                .Fields("ChequeV").Value = DT2.Rows(X)("ACC_D_E.NCustomer").ToString
                .Fields("SNumDoc").Value = DT2.Rows(X)("SNumDoc").ToString
                .Fields("NumDoc").Value = DT2.Rows(X)("NumDoc").ToString
                ' SNumInv is copied only for codes up to 2 and is left empty for all other codes.
                If .Fields("Code").Value <= 2 Then .Fields("SNumInv").Value = DT2.Rows(X)("SNumInv").ToString Else .Fields("SNumInv").Value = ""
                .Update()
                Me.Text = "Customer Statement ..." & CN
            ElseIf Sam = 2 Or Sam = 3 Then
                ' MoveAC passes Sam 2 or 3 only for codes 4 to 8 and 10, so this condition holds
                ' on each call it makes and S6 is always "Stock_G" with the TypeE condition.
                If DT2.Rows(X)("ACC_D_E.Code").ToString <= 8 Or DT2.Rows(X)("ACC_D_E.Code").ToString = 10 Then
                    S6 = "Stock_G"
                    S7 = " And TypeE = ''"
                End If
                ' The lines are fetched by the row's ACC_D_E.NumInv, with no fallback to Number,
                ' and ordered by Num so they come out in line order. Old picks the connections the
                ' Check19 loop has opened.
                If Old Then
                    If DatabaseType = DBType.SqlServer Then
                        Adapt = New SqlDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X)("ACC_D_E.NumInv").ToString & S7 & " Order By [Num]", OldGSQLConnection)
                        Adapt.Fill(DS, S6)
                    ElseIf DatabaseType = DBType.Access Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X)("ACC_D_E.NumInv").ToString & S7 & " Order By [Num]", OldAccessConnection)
                        AAdapt.Fill(DS, S6)
                    ElseIf DatabaseType = DBType.MySQL Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM " & S6 & " Where Number = " & DT2.Rows(X)("ACC_D_E.NumInv").ToString & S7 & " Order By Num", OldMySQLConnection)
                        MAdapt.Fill(DS, S6)
                    End If
                Else
                    If DatabaseType = DBType.SqlServer Then
                        Adapt = New SqlDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X)("ACC_D_E.NumInv").ToString & S7 & " Order By [Num]", GSQLConnection)
                        Adapt.Fill(DS, S6)
                    ElseIf DatabaseType = DBType.Access Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM " & S6 & " Where [Number] = " & DT2.Rows(X)("ACC_D_E.NumInv").ToString & S7 & " Order By [Num]", AccessConnection)
                        AAdapt.Fill(DS, S6)
                    ElseIf DatabaseType = DBType.MySQL Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM " & S6 & " Where Number = " & DT2.Rows(X)("ACC_D_E.NumInv").ToString & S7 & " Order By Num", MySQLConnection)
                        MAdapt.Fill(DS, S6)
                    End If
                End If
                ' Column names used for the line amount and unit price in the writes below.
                S4 = "Total"
                S5 = "UPrice"
                ' A row whose lines are missing still gets one summary row, but only when Check03
                ' is clear (the Sam 3 path). Under Check03 the Sam 1 row written just before
                ' already stands for the entry.
                If (Not DS.Tables.Contains(S6) OrElse DS.Tables(S6).Rows.Count = 0) And Not Check03.Checked Then
                    .AddNew()
                    CN += 1
                    .Fields("Number").Value = CN
                    .Fields("NumRec").Value = DT2.Rows(X)("ACC_D_E.NumB").ToString
                    If Val(DT2.Rows(X)("ACC_D_E.NumInv").ToString) = 0 Then
                        .Fields("NumInv").Value = DT2.Rows(X)("ACC_D_E.Number").ToString
                    Else
                        .Fields("NumInv").Value = DT2.Rows(X)("ACC_D_E.NumInv").ToString
                    End If
                    .Fields("RecInv").Value = DT2.Rows(X)("ACC_D_E.NumRec").ToString
                    .Fields("NoInv").Value = DT2.Rows(X)("ACC_D_E.NoInvE").ToString
                    .Fields("Code").Value = DT2.Rows(X)("ACC_D_E.Code").ToString
                    .Fields("Date").Value = DT2.Rows(X)("E_Date").ToString
                    If DT2.Rows(X)("E_Money").ToString = SMoney.Text Then
                        Rased += Val(DT2.Rows(X)("E_Maden").ToString) - Val(DT2.Rows(X)("E_Daen").ToString)
                        .Fields("Maden").Value = DT2.Rows(X)("E_Maden").ToString
                        .Fields("Daen").Value = DT2.Rows(X)("E_Daen").ToString
                        .Fields("Money").Value = SMoney.Text
                        .Fields("RMoney").Value = RMoney.Text
                        .Fields("SolM").Value = Val(SolM.Text)
                    Else
                        If Users_Check(33) Then
                            R1 = Val(DT2.Rows(X)("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT2.Rows(X)("E_SolM").ToString)
                        End If
                        Rased += (Val(DT2.Rows(X)("E_Maden").ToString) - Val(DT2.Rows(X)("E_Daen").ToString)) * R1
                        If SMoney.Text = "Different" Then
                            .Fields("Maden").Value = DT2.Rows(X)("E_Maden").ToString
                            .Fields("Daen").Value = DT2.Rows(X)("E_Daen").ToString
                            .Fields("Money").Value = DT2.Rows(X)("E_Money").ToString
                            .Fields("RMoney").Value = DT2.Rows(X)("E_RMoney").ToString
                            .Fields("SolM").Value = DT2.Rows(X)("E_SolM").ToString
                        Else
                            .Fields("Maden").Value = System.Math.Round(Val(DT2.Rows(X)("E_Maden").ToString) * R1, Users_Digits)
                            .Fields("Daen").Value = System.Math.Round(Val(DT2.Rows(X)("E_Daen").ToString) * R1, Users_Digits)
                            .Fields("Money").Value = SMoney.Text
                            .Fields("RMoney").Value = RMoney.Text
                            .Fields("SolM").Value = Val(SolM.Text)
                        End If
                    End If
                    .Fields("Rased").Value = 0
                    .Fields("SRased").Value = ""
                    If Rased > 0 Then
                        .Fields("SRased").Value = "Debit"
                        .Fields("Rased").Value = System.Math.Round(Rased, Users_Digits)
                    End If
                    If Rased < 0 Then
                        .Fields("SRased").Value = "Credit"
                        .Fields("Rased").Value = System.Math.Round(System.Math.Abs(Rased), Users_Digits)
                    End If
                    .Fields("CodeA").Value = DT2.Rows(X)("E_Code").ToString
                    .Fields("NameA").Value = DT2.Rows(X)("ACC_D_E.Name").ToString
                    .Fields("NumCodeA").Value = DT2.Rows(X)("ACC_D_E.NumCode").ToString
                    ' Unlike the Sam 1 branch, the note always comes from Stock_F.Note here,
                    ' whatever IsView is.
                    .Fields("NoteA").Value = DT2.Rows(X)("Stock_F.Note").ToString
                    If .Fields("CodeA").Value = SCode.Text Then
                        .Fields("NCustomer").Value = DT2.Rows(X)("Stock_F.NCustomer").ToString
                        .Fields("CCode").Value = DT2.Rows(X)("Stock_F.CCode").ToString
                        .Fields("Customer").Value = DT2.Rows(X)("Stock_F.Customer").ToString
                    Else
                        .Fields("NCustomer").Value = DT2.Rows(X)("Stock_F.NumCode").ToString
                        .Fields("CCode").Value = DT2.Rows(X)("Stock_F.Code").ToString
                        .Fields("Customer").Value = DT2.Rows(X)("Stock_F.Name").ToString
                    End If
                    .Fields("Pay").Value = DT2.Rows(X)("Pay").ToString
                    .Fields("SalesMan").Value = DT2.Rows(X)("SalesMan").ToString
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
                    .Fields("SSend").Value = DT2.Rows(X)("ACC_D_E.SSendE").ToString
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
                    Me.Text = "Customer Statement ..." & CN
                End If
                ' One Detail row per item line, in the Num order of the query.
                For I = 0 To DS.Tables(S6).Rows.Count - 1
                    .AddNew()
                    CN += 1
                    .Fields("Number").Value = CN
                    .Fields("NumRec").Value = DT2.Rows(X)("ACC_D_E.NumB").ToString
                    ' With IsLast set, line rows carry NumInv 0 instead of the number used by the
                    ' other rows.
                    If IsLast Then
                        .Fields("NumInv").Value = 0
                    Else
                        If Val(DT2.Rows(X)("ACC_D_E.NumInv").ToString) = 0 Then
                            .Fields("NumInv").Value = DT2.Rows(X)("ACC_D_E.Number").ToString
                        Else
                            .Fields("NumInv").Value = DT2.Rows(X)("ACC_D_E.NumInv").ToString
                        End If
                    End If
                    .Fields("RecInv").Value = DT2.Rows(X)("ACC_D_E.NumRec").ToString
                    .Fields("NoInv").Value = DT2.Rows(X)("ACC_D_E.NoInvE").ToString
                    .Fields("Code").Value = DT2.Rows(X)("ACC_D_E.Code").ToString
                    .Fields("Date").Value = DT2.Rows(X)("E_Date").ToString
                    If DT2.Rows(X)("E_Money").ToString = SMoney.Text Then
                        ' Under Sam 3 the side follows the sign of the entry's E_Maden, not of the
                        ' line. For example, an entry with E_Maden 300, a starting Rased of 50 and
                        ' lines totalling 100 and 200 gives a row with Maden 100 and Rased 150,
                        ' then a row with Maden 200 and Rased 350.
                        If Sam = 2 Then
                            .Fields("Maden").Value = 0
                            .Fields("Daen").Value = 0
                        ElseIf Sam = 3 Then
                            If Val(DT2.Rows(X)("E_Maden").ToString) > 0 Then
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
                        ' A line in another currency uses the same R1 rule as the entry rows.
                        ' Rased always takes the converted line total, while under "Different" the
                        ' row keeps the raw total.
                        If Users_Check(33) Then
                            R1 = Val(DT2.Rows(X)("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT2.Rows(X)("E_SolM").ToString)
                        End If
                        If Sam = 2 Then
                            .Fields("Maden").Value = 0
                            .Fields("Daen").Value = 0
                        ElseIf Sam = 3 Then
                            If Val(DT2.Rows(X)("E_Maden").ToString) > 0 Then
                                Rased += Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1
                                If SMoney.Text = "Different" Then
                                    .Fields("Daen").Value = 0
                                    .Fields("Maden").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                                Else
                                    .Fields("Daen").Value = 0
                                    .Fields("Maden").Value = System.Math.Round(Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1, Users_Digits)
                                End If
                            Else
                                Rased -= Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1
                                If SMoney.Text = "Different" Then
                                    .Fields("Maden").Value = 0
                                    .Fields("Daen").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                                Else
                                    .Fields("Maden").Value = 0
                                    .Fields("Daen").Value = System.Math.Round(Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1, Users_Digits)
                                End If
                            End If
                        End If
                        If SMoney.Text = "Different" Then
                            .Fields("Money").Value = DT2.Rows(X)("E_Money").ToString
                            .Fields("RMoney").Value = DT2.Rows(X)("E_RMoney").ToString
                            .Fields("SolM").Value = DT2.Rows(X)("E_SolM").ToString
                            .Fields("UPrice").Value = Val(DS.Tables(S6).Rows(I).Item(S5).ToString)
                            .Fields("Total").Value = Val(DS.Tables(S6).Rows(I).Item(S4).ToString)
                        Else
                            .Fields("Money").Value = SMoney.Text
                            .Fields("RMoney").Value = RMoney.Text
                            .Fields("SolM").Value = Val(SolM.Text)
                            ' Unit price and total are converted and rounded in the same way as
                            ' the amounts, so a row's figures stay in one currency.
                            .Fields("UPrice").Value = System.Math.Round(Val(DS.Tables(S6).Rows(I).Item(S5).ToString) * R1, Users_Digits)
                            .Fields("Total").Value = System.Math.Round(Val(DS.Tables(S6).Rows(I).Item(S4).ToString) * R1, Users_Digits)
                        End If
                    End If
                    ' The balance columns are filled only for Sam 3, so Sam 2 line rows show an
                    ' empty balance and the running balance stays on the Sam 1 rows.
                    .Fields("Rased").Value = 0
                    .Fields("SRased").Value = ""
                    If Sam = 3 Then
                        If Rased > 0 Then
                            .Fields("SRased").Value = "Debit"
                            .Fields("Rased").Value = System.Math.Round(Rased, Users_Digits)
                        End If
                        If Rased < 0 Then
                            .Fields("SRased").Value = "Credit"
                            .Fields("Rased").Value = System.Math.Round(System.Math.Abs(Rased), Users_Digits)
                        End If
                    End If
                    .Fields("CodeA").Value = DT2.Rows(X)("E_Code").ToString
                    .Fields("NameA").Value = DT2.Rows(X)("ACC_D_E.Name").ToString
                    .Fields("NumCodeA").Value = DT2.Rows(X)("ACC_D_E.NumCode").ToString
                    .Fields("NoteA").Value = DT2.Rows(X)("Stock_F.Note").ToString
                    If .Fields("CodeA").Value = SCode.Text Then
                        .Fields("NCustomer").Value = DT2.Rows(X)("Stock_F.NCustomer").ToString
                        .Fields("CCode").Value = DT2.Rows(X)("Stock_F.CCode").ToString
                        .Fields("Customer").Value = DT2.Rows(X)("Stock_F.Customer").ToString
                    Else
                        .Fields("NCustomer").Value = DT2.Rows(X)("Stock_F.NumCode").ToString
                        .Fields("CCode").Value = DT2.Rows(X)("Stock_F.Code").ToString
                        .Fields("Customer").Value = DT2.Rows(X)("Stock_F.Name").ToString
                    End If
                    .Fields("Pay").Value = DT2.Rows(X)("Pay").ToString
                    .Fields("SalesMan").Value = DT2.Rows(X)("SalesMan").ToString
                    ' Detail is True only on item-line rows; every other branch writes False.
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
                    .Fields("SSend").Value = DT2.Rows(X)("ACC_D_E.SSendE").ToString
                    .Fields("Date1").Value = ""
                    .Fields("Date2").Value = ""
                    .Fields("TDate").Value = ""
                    .Fields("IsView").Value = IsView
                    .Fields("Cheque").Value = ""
                    .Fields("ChequeV").Value = ""
                    .Fields("SNumDoc").Value = ""
                    .Fields("NumDoc").Value = 0
                    .Fields("SNumInv").Value = ""
                    ' Line rows are never marked as the invoice row, whatever IsInvoice holds for
                    ' the entry.
                    .Fields("IsInvoice").Value = False
                    ' Item-specific columns are copied only for codes up to 8 and code 10. CDate
                    ' needs both Date1 and Date2 to hold valid date text.
                    If .Fields("Code").Value <= 8 Or .Fields("Code").Value = 10 Then
                        .Fields("Stock").Value = DS.Tables(S6).Rows(I).Item("Stock").ToString
                        .Fields("SGroup").Value = DS.Tables(S6).Rows(I).Item("SGroup").ToString
                        .Fields("NumCodeI").Value = DS.Tables(S6).Rows(I).Item("NumCode").ToString
                        .Fields("CodeI").Value = DS.Tables(S6).Rows(I).Item("Code").ToString
                        .Fields("Type").Value = DS.Tables(S6).Rows(I).Item("Type").ToString
                        .Fields("Serial").Value = DS.Tables(S6).Rows(I).Item("Serial").ToString
                        .Fields("Mensure").Value = DS.Tables(S6).Rows(I).Item("Mensure").ToString
                        .Fields("Color").Value = DS.Tables(S6).Rows(I).Item("Color").ToString
                        .Fields("Qty").Value = DS.Tables(S6).Rows(I).Item("Qty").ToString
                        .Fields("Discount").Value = DS.Tables(S6).Rows(I).Item("Discount").ToString
                        .Fields("VAT").Value = DS.Tables(S6).Rows(I).Item("VAT").ToString
                        .Fields("Date1").Value = CDate(DS.Tables(S6).Rows(I).Item("Date1").ToString)
                        .Fields("Date2").Value = CDate(DS.Tables(S6).Rows(I).Item("Date2").ToString)
                    End If
                    ' Name and note are copied for every line, whatever the code.
                    .Fields("NameI").Value = DS.Tables(S6).Rows(I).Item("Name").ToString
                    .Fields("Note").Value = DS.Tables(S6).Rows(I).Item("Note").ToString
                    .Update()
                    Me.Text = "Customer Statement ..." & CN
                Next
                ' Emptying the table makes the next call's Fill start from nothing; without this,
                ' the lines of earlier rows would be written again under later ones.
                DS.Tables(S6).Clear()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Fills the temporary table in a fixed order: open dbTemp and create the table, build the
    ''' WHERE fragments, load the period rows into DT2 and all rows into DT1, sum DT1 into Rased,
    ''' write the opening row, then walk DT2 through Add_To_Ti. With Check19 set, it repeats the
    ''' walk over older databases into TTi1 and renumbers that table. DT1, DT2 and the recordset are
    ''' cleared or closed at each stage, so a second run starts empty.
    ''' </summary>
    Private Sub MoveAC()
        On Error Resume Next
        Dim I As Integer
        Dim D As Integer
        Dim J As Integer
        Dim OI As Integer
        Dim DI As Integer
        Dim M As String
        Dim N As Integer
        Dim X As Integer
        Dim Y As Integer
        ' The opening-balance row is written before any group begins, so it stores IsView False.
        IsView = False
        Me.Cursor = Cursors.WaitCursor
        ' State 1 is ADO's open state; the temporary database is closed and reopened on each run.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb", , , -1)
        ' Each run writes into a newly created table whose name is kept in TTi.
        TTi = Get_TableName()
        Create_Tables(TTi, 2)
        S2 = ""
        S3 = ""
        CN = 0
        Rased = 0
        LastInv = 0
        ' Single quotes in the code are doubled so they stay inside the SQL string literal.
        S1 = "(ACC_D_E.E_Code = '" & Replace(SCode.Text, "'", "''") & "'"
        ' Check14 widens S1 to the accounts whose CodeR equals SCode. For example, SCode 100 with
        ' sub-accounts 101 and 102 gives (ACC_D_E.E_Code = '100' Or ACC_D_E.E_Code = '101' Or
        ' ACC_D_E.E_Code = '102').
        If Check14.Checked Then
            Read_To_DataSet("SELECT * FROM ACC_A Where [CodeR] = '" & Replace(SCode.Text, "'", "''") & "'", "ACC_A", DS)
            For I = 0 To DS.Tables("ACC_A").Rows.Count - 1
                S1 &= " Or ACC_D_E.E_Code = '" & Replace(DS.Tables("ACC_A").Rows(I)("Code").ToString, "'", "''") & "'"
            Next
            DS.Clear()
        End If
        S1 &= ")"
        ' Check16 starts the period at the account's own date, DDT, and keeps only rows with
        ' E_Abeer false. SQL Server compares the value as the text 'False'; the other engines use
        ' the boolean literal.
        If Check16.Checked Then
            FDate.Value = DDT
            If DatabaseType = DBType.SqlServer Then
                S2 = " And ACC_D_E.E_Abeer = 'False'"
            Else
                S2 = " And ACC_D_E.E_Abeer = False"
            End If
        End If
        ' Unless Users_Check(36) is set, rows with SP set are left out, using the same
        ' text-or-boolean form per engine.
        If Not Users_Check(36) And DatabaseType = DBType.SqlServer Then
            S3 = " And ACC_D_E.SP = 'False'"
        ElseIf Not Users_Check(36) And Not DatabaseType = DBType.SqlServer Then
            S3 = " And ACC_D_E.SP = False"
        End If
        ' Check20 clear drops rows whose two amounts add up to 0; Check21 clear keeps only rows
        ' whose SSend equals the fixed value in the condition.
        If Not Check20.Checked Then S3 &= " And (ACC_D_E.E_Maden + ACC_D_E.E_Daen) <> 0"
        If Not Check21.Checked Then S3 &= " And ACC_D_E.SSend = 'مرحل'"
        ' Each unchecked entry in List1 or List2 leaves out rows whose NoInvE equals that entry's
        ' text, which is inserted into the SQL as it stands.
        For N = 0 To List1.Items.Count - 1
            If Not List1.GetItemChecked(N) Then S3 &= " And ACC_D_E.NoInvE <> '" & List1.Items(N) & "'"
        Next
        For N = 0 To List2.Items.Count - 1
            If Not List2.GetItemChecked(N) Then S3 &= " And ACC_D_E.NoInvE <> '" & List2.Items(N) & "'"
        Next
        ' These conditions are on Stock_F columns; in a LEFT JOIN, rows without a matching Stock_F
        ' row have NULL there and so fail each condition that is set.
        If CCode.Text <> "" Then S3 &= " And Stock_F.CCode = '" & Replace(CCode.Text, "'", "''") & "'"
        If SalesMan.Text <> "" Then S3 &= " And Stock_F.SalesMan = '" & Replace(SalesMan.Text, "'", "''") & "'"
        ' Each choice matches either of two stored spellings of Pay; any other Pay text adds no
        ' condition.
        If Pay.Text = "Valid" Then
            S3 &= " And (Stock_F.Pay = 'صالحة' Or Stock_F.Pay = 'Valid')"
        ElseIf Pay.Text = "InValid" Then
            S3 &= " And (Stock_F.Pay = 'تالفة' Or Stock_F.Pay = 'InValid')"
        End If
        ' The recordset has to be open before any Add_To_Ti call, including the opening-balance
        ' row.
        Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi & "]")
        ' Date bounds are formatted with R_Date; SQL Server and MySQL take them quoted and Access
        ' between # signs. Rows are ordered by date, NumB, Number and Num, which is the order in
        ' which the balance runs. Rows that share a date, NumB and Number stay adjacent, which the
        ' LastInv test in the loop depends on.
        If DatabaseType = DBType.SqlServer Then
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
        ' Same account and S3 filters, but no date bounds and no S2, so DT1 also holds the rows
        ' before the period.
        If DatabaseType = DBType.SqlServer Then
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
        ' Opening balance: sums DT1 rows dated before the first period row. DT1 is ordered by
        ' E_Date, so the loop stops at the first row on or after that date. For example, with the
        ' first period row on day 10 and earlier rows Maden 100 on day 3 and Daen 40 on day 8,
        ' Rased becomes 60.
        If DT2.Rows.Count > 0 Then
            For D = 0 To DT1.Rows.Count - 1
                If CDate(DT1.Rows(D)("E_Date").ToString) < CDate(DT2.Rows(0)("E_Date").ToString) Then
                    If DT1.Rows(D)("E_Money").ToString = SMoney.Text Then
                        Rased += Val(DT1.Rows(D)("E_Maden").ToString) - Val(DT1.Rows(D)("E_Daen").ToString)
                    Else
                        If Users_Check(33) Then
                            R1 = Val(DT1.Rows(D)("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT1.Rows(D)("E_SolM").ToString)
                        End If
                        Rased += (Val(DT1.Rows(D)("E_Maden").ToString) - Val(DT1.Rows(D)("E_Daen").ToString)) * R1
                    End If
                Else
                    Exit For
                End If
                Application.DoEvents()
            Next
        ElseIf DT1.Rows.Count > 0 Then
            For D = 0 To DT1.Rows.Count - 1
                If CDate(DT1.Rows(D)("E_Date").ToString) <= TDate.Value Then
                    If DT1.Rows(D)("E_Money").ToString = SMoney.Text Then
                        Rased += Val(DT1.Rows(D)("E_Maden").ToString) - Val(DT1.Rows(D)("E_Daen").ToString)
                    Else
                        If Users_Check(33) Then
                            R1 = Val(DT1.Rows(D)("E_SolM").ToString) / Val(SolM.Text)
                        Else
                            R1 = Val(SolM.Text) / Val(DT1.Rows(D)("E_SolM").ToString)
                        End If
                        Rased += (Val(DT1.Rows(D)("E_Maden").ToString) - Val(DT1.Rows(D)("E_Daen").ToString)) * R1
                    End If
                Else
                    Exit For
                End If
                Application.DoEvents()
            Next
        End If
        DT1.Clear()
        ' The opening row is written only when the summed balance is non-zero.
        If Rased <> 0 Then Add_To_Ti(0, 0, False)
        For I = 0 To DT2.Rows.Count - 1
            ' Codes up to 3, code 9 and from 11 upward always give one row each. Codes 4 to 8 and
            ' 10 are expanded according to Check02 and Check03.
            If DT2.Rows(I)("ACC_D_E.Code").ToString <= 3 Then
                IsInvoice = False
                Add_To_Ti(1, I, False)
            ElseIf DT2.Rows(I)("ACC_D_E.Code").ToString >= 11 Or DT2.Rows(I)("ACC_D_E.Code").ToString = 9 Then
                IsInvoice = False
                Add_To_Ti(1, I, False)
            Else
                ' Without Check02, every row gives a single Sam 1 row and no item lines.
                If Not Check02.Checked Then
                    IsInvoice = False
                    Add_To_Ti(1, I, False)
                Else
                    ' Under Check03, the first row of a new Number is flagged IsView and
                    ' IsInvoice, and a Num above 2 drops IsInvoice. Each row gets a Sam 1 row, and
                    ' the first row of a new Number with Num up to 2 is followed by its
                    ' zero-amount line rows. For example, Number 7 with rows Num 1 and 2 gives a
                    ' flagged row plus lines, then a plain row.
                    If Check03.Checked Then
                        If LastInv = CDbl(DT2.Rows(I)("ACC_D_E.Number").ToString) Then
                            IsView = False
                            IsInvoice = False
                        Else
                            IsView = True
                            IsInvoice = True
                        End If
                        ' Num is compared as a number after late-bound conversion of the text.
                        If DT2.Rows(I)("Num").ToString > 2 Then IsInvoice = False

                        Add_To_Ti(1, I, False)
                        If LastInv <> CDbl(DT2.Rows(I)("ACC_D_E.Number").ToString) And DT2.Rows(I)("Num").ToString <= 2 Then Add_To_Ti(2, I, False)
                        ' LastInv is updated only after both calls, so the test above still
                        ' compares against the previous row.
                        LastInv = DT2.Rows(I)("ACC_D_E.Number").ToString
                    Else
                        ' With Check03 clear, the first row of a new Number with Num up to 2
                        ' becomes a Sam 3 call, which puts the amount on the item lines instead of
                        ' on a single row; the other rows of that Number get Sam 1 rows.
                        If Not Check03.Checked Then
                            If LastInv = CDbl(DT2.Rows(I)("ACC_D_E.Number").ToString) Then
                                IsView = False
                                IsInvoice = False
                            Else
                                IsView = True
                                IsInvoice = False
                            End If
                            If LastInv <> CDbl(DT2.Rows(I)("ACC_D_E.Number").ToString) And DT2.Rows(I)("Num").ToString <= 2 Then
                                Add_To_Ti(3, I, False)
                            Else
                                Add_To_Ti(1, I, False)
                            End If
                            LastInv = DT2.Rows(I)("ACC_D_E.Number").ToString
                        End If
                    End If
                End If
            End If
            Application.DoEvents()
        Next

        ' DT2 is emptied and the recordset closed so that the Check19 loop can reuse both.
        DT2.Clear()
        TDataRc.Close()
        ' Check19 walks a chain of databases: M starts at Users_DataBase, and the
        ' Constants.SDataBase value of each database names the next one. The walk ends on an empty
        ' name or on a failed connection.
        If Check19.Checked Then
            J = 0
            M = Users_DataBase
            While M <> ""
                ' Each database starts from a zero balance, its own numbering and no previous
                ' Number, and no opening-balance row is written for it.
                CN = 0
                Rased = 0
                LastInv = 0
                OldGeneralConnection(M, False)
                If PassGo Then
                    ' TTi1 is created only for the first database that connects, and every later
                    ' database appends to the same table.
                    If J = 0 Then
                        TTi1 = Get_TableName()
                        Create_Tables(TTi1, 2)
                    End If
                    Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "]")

                    If DatabaseType = DBType.SqlServer Then

                        ' No date bounds and no S2, so each older database contributes all of its
                        ' matching rows.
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
                    ' Same dispatch as the main loop, but with Old True so that item lines are
                    ' read through the older connections.
                    For I = 0 To DT2.Rows.Count - 1
                        If DT2.Rows(I)("ACC_D_E.Code").ToString <= 3 Then
                            IsInvoice = False
                            Add_To_Ti(1, I, True)
                        ElseIf DT2.Rows(I)("ACC_D_E.Code").ToString >= 11 Or DT2.Rows(I)("ACC_D_E.Code").ToString = 9 Then
                            IsInvoice = False
                            Add_To_Ti(1, I, True)
                        Else
                            If Not Check02.Checked Then
                                IsInvoice = False
                                Add_To_Ti(1, I, True)
                            Else
                                If Check03.Checked Then
                                    If LastInv = CDbl(DT2.Rows(I)("ACC_D_E.Number").ToString) Then
                                        IsView = False
                                        IsInvoice = False
                                    Else
                                        IsView = True
                                        IsInvoice = True
                                    End If
                                    If DT2.Rows(I)("Num").ToString > 2 Then IsInvoice = False

                                    Add_To_Ti(1, I, True)
                                    If LastInv <> CDbl(DT2.Rows(I)("ACC_D_E.Number").ToString) And DT2.Rows(I)("Num").ToString <= 2 Then
                                        Add_To_Ti(2, I, True)
                                    End If
                                    LastInv = DT2.Rows(I)("ACC_D_E.Number").ToString
                                Else
                                    If Not Check03.Checked Then
                                        If LastInv = CDbl(DT2.Rows(I)("ACC_D_E.Number").ToString) Then
                                            IsView = False
                                            IsInvoice = False
                                        Else
                                            IsView = True
                                            IsInvoice = False
                                        End If
                                        If LastInv <> CDbl(DT2.Rows(I)("ACC_D_E.Number").ToString) And DT2.Rows(I)("Num").ToString <= 2 Then
                                            Add_To_Ti(3, I, True)
                                        Else
                                            Add_To_Ti(1, I, True)
                                        End If
                                        LastInv = DT2.Rows(I)("ACC_D_E.Number").ToString
                                    End If
                                End If
                            End If
                        End If
                        Application.DoEvents()
                    Next
                    DT2.Clear()
                    TDataRc.Close()
                    J += 1

                    ' M is cleared before the read, so if the read fails, the loop ends instead of
                    ' visiting the same database again.
                    M = ""
                    If DatabaseType = DBType.SqlServer Then
                        OldGSQLCmd.CommandText = "SELECT * FROM [Constants]"
                        OldGDR = OldGSQLCmd.ExecuteReader
                        OldGDR.Read()
                        M = OldGDR.Item("SDataBase")
                        OldGDR.Close()
                    ElseIf DatabaseType = DBType.Access Then
                        OldAccessCmd.CommandText = "SELECT * FROM [Constants]"
                        OldAccessDR = OldAccessCmd.ExecuteReader
                        OldAccessDR.Read()
                        M = OldAccessDR.Item("SDataBase")
                        OldAccessDR.Close()
                    ElseIf DatabaseType = DBType.MySQL Then
                        OldMySQLCmd.CommandText = "SELECT * FROM Constants"
                        OldMyDR = OldMySQLCmd.ExecuteReader
                        OldMyDR.Read()
                        M = OldMyDR.Item("SDataBase")
                        OldMyDR.Close()
                    End If
                Else
                    ' A failed connection ends the walk and takes one off J. If the first database
                    ' fails, J becomes -1 and no renumbering happens; if two connect and the third
                    ' fails, J is 1.
                    M = ""
                    J -= 1
                End If
                ' All three older connections are closed on each pass, whichever engine was used.
                OldGSQLConnection.Close()
                OldAccessConnection.Close()
                OldMySQLConnection.Close()
            End While
            ' Each database restarted its numbering at 1, so TTi1 is renumbered 1 to n by Date and
            ' then old Number. For example, two databases that each wrote Numbers 1 to 3 end with
            ' Numbers 1 to 6 in date order.
            If J > 0 Then
                CN = 1
                Open_Rec(dbTemp, TDataRc, "Select * From [" & TTi1 & "] Order By [Date], [Number]")
                While Not TDataRc.EOF
                    TDataRc.Fields("Number").Value = CN
                    TDataRc.Update()
                    TDataRc.MoveNext()
                    Application.DoEvents()
                    CN += 1
                End While
                TDataRc.Close()
            End If
        End If
        ' Both temporary tables are complete here; only the connection is closed, and the tables
        ' stay in Temp.mdb.
        dbTemp.Close()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' List2 always receives all seven row kinds, checked where the user's rights allow; List1
    ''' receives only the permitted kinds, all checked. MoveAC excludes the unchecked entries of
    ''' both lists, so a kind without rights stays excluded through List2 unless it is checked
    ''' there.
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
        If Users_CheckL(101) Then
            List1.Items.Add("POS Cash", True)
            List2.Items.Add("POS Cash", True)
        Else
            List2.Items.Add("POS Cash", False)
        End If
        ' When List1 is empty, this assignment fails and On Error Resume Next moves on to List2.
        List1.SelectedIndex = 0
        List2.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' The currency lists are filled first, and "Different" is appended to SMoney together with an
    ''' empty RMoney and a SolM of 1, so the three lists share the last index. SCode is set last;
    ''' its TextChanged lookup can then replace SMoney with the account's currency.
    ''' </summary>
    Private Sub FrmIAE2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Text(SalesMan, "Stock_F", "SalesMan")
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
    ''' MoveAC runs first so that the temporary tables are filled before the report form opens. The
    ''' form's state is then copied into shared variables, with each checkbox stored at the Checks
    ''' index matching its number. Users_Check(10) decides between a modeless Show and a modal
    ''' ShowDialog.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        Dim FRep As New FrmINE2
        Call MoveAC()
        ' Add_To_Ti appends the row counter to the title, so the title is reset here.
        Me.Text = "Customer Statement ..."
        tCode = SCode.Text
        tName = SName.Text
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
            Call FRep.Show(Me)
        Else
            Call FRep.ShowDialog(Me)
        End If
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only ACC_A rows with Mos = 1, plus the SSP(14) fragment, count as a match. A match fills the
    ''' name, NumCode, tMoney, DDT and SMoney with the account's currency. CmdOk stays enabled only
    ''' while the code matches an account.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        '*************************************************
        'المقصود : البحث عن اسم الحساب لانهاء كود الحساب
        '*************************************************
        On Error Resume Next

        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 1" & SSP(14), "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                SName.Text = DS.Tables("ACC_A").Rows(0)("Name").ToString
                NumCode = Val(DS.Tables("ACC_A").Rows(0)("Number").ToString)
                tMoney = DS.Tables("ACC_A").Rows(0)("Money").ToString
                ' The Date column text is converted into the Date field implicitly; Check16 later
                ' reads it through MoveAC.
                DDT = DS.Tables("ACC_A").Rows(0)("Date").ToString
                SMoney.Text = DS.Tables("ACC_A").Rows(0)("Money").ToString
                CmdOk.Enabled = True
            Else
                SName.Text = ""
                NumCode = 0
                CmdOk.Enabled = False
            End If
            ' The table is emptied so the next lookup does not see this row at index 0.
            DS.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CmdOk.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Fills only the displayed Customer name; MoveAC filters on the CCode text itself, whether or
    ''' not a name was found here.
    ''' </summary>
    Private Sub CCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        '*************************************************
        'المقصود : البحث عن اسم الحساب لانهاء كود الحساب
        '*************************************************
        On Error Resume Next

        If CCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode.Text, "'", "''") & "' And [Mos] = 1" & SSP(14), "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                Customer.Text = DS.Tables("ACC_A").Rows(0)("Name").ToString
            Else
                Customer.Text = ""
            End If
            DS.Tables("ACC_A").Clear()
        Else
            Customer.Text = ""
        End If
    End Sub
    ''' <summary>
    ''' F4, when Users_EmpChk(11) allows it, opens FrmALE2 preset with the current code and name.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim FAAD As New FrmALE2
            Dim Ok_Exit As Integer
            tCode = SCode.Text
            tName = SName.Text
            Ok_Exit = FAAD.ShowDialog(Me)
            ' Column 1 of the current row is taken as the code, and assigning it runs the
            ' TextChanged lookup.
            If Ok_Exit = Windows.Forms.DialogResult.OK Or Ok_Exit = Windows.Forms.DialogResult.Yes Then
                SCode.Text = FAAD.DG.Item(1, FAAD.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same picker for the customer code; assigning CCode runs CCode_TextChanged, which fills
    ''' Customer.
    ''' </summary>
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim FAAD As New FrmALE2
            Dim Ok_Exit As Integer
            tCode = CCode.Text
            tName = Customer.Text
            Ok_Exit = FAAD.ShowDialog(Me)
            If Ok_Exit = Windows.Forms.DialogResult.OK Or Ok_Exit = Windows.Forms.DialogResult.Yes Then
                CCode.Text = FAAD.DG.Item(1, FAAD.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub
    ''' <summary>
    ''' Moves the two hidden lists to the same index as SMoney, then copies their texts into SolM
    ''' and RMoney; this assumes the three lists hold the same number of entries.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        '**********************************************
        'المقصود: تثبيت قيمة العملة في القوائم المقابلة
        '**********************************************
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub
    ''' <summary>
    ''' SolM is the divisor or dividend of every R1 computation, and this keeps its value from the
    ''' form non-zero by turning 0 or non-numeric text into 1.
    ''' </summary>
    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        '*******************************************
        'المقصود: اعتماد التعادل صفر لتعادل عددي 1
        '*******************************************
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub
    ''' <summary>
    ''' Check03 follows Check02 whenever Check02 changes, so switching line expansion on defaults to
    ''' zero-amount line rows (Sam 2) and switching it off clears Check03. Add_To_Ti reads Check03
    ''' directly when it decides on summary rows.
    ''' </summary>
    Private Sub Check02_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check02.CheckedChanged
        Check03.Checked = Check02.Checked
    End Sub

    ''' <summary>
    ''' FDate is hidden under Check16 because MoveAC overwrites it with DDT.
    ''' </summary>
    Private Sub Check16_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Check16.CheckedChanged
        FDate.Visible = Not Check16.Checked
    End Sub
    ''' <summary>
    ''' A left click with Shift held passes List1 through Change_CheckedListBox and stores the list
    ''' it returns back into List1.
    ''' </summary>
    Private Sub List1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles List1.MouseDown
        MyBase.OnMouseDown(e)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If (Control.ModifierKeys And Keys.Shift) <> 0 Then
                List1 = Change_CheckedListBox(List1)
            End If
        End If
    End Sub

End Class
