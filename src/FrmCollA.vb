Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
''' <summary>
''' Form that merges each invoice of type CodeInv in the F_Date to T_Date range with its matching
''' invoices, through SQL Server, Access or MySQL depending on DatabaseType.
''' </summary>
Public Class FrmCollA
    ''' <summary>
    ''' Target-side data set: the invoice list in Stock_F, the target's ACC_D row, and the one-row
    ''' lookups made while merging lines and entries.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Holds the invoices found to match one target, together with their Stock_G lines, ACC_D row
    ''' and ACC_E entries. Collecting clears it at the end of every call.
    ''' </summary>
    Dim DS1 As New DataSet
    ''' <summary>
    ''' Filters every Stock_F query by [CodeInv]. The form load resets it from FoFo again.
    ''' </summary>
    Dim CodeInv As Byte = FoFo
    ''' <summary>
    ''' Holds one adapter per backend. Each query replaces the adapter for the active DatabaseType.
    ''' </summary>
    Dim Adapt As New SqlDataAdapter
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySqlDataAdapter
    ''' <summary>
    ''' Running sums of the target's ACC_D Maden and Daen. CmdOk_Click seeds them from the target,
    ''' Collecting adds each merged invoice's row, and CmdOk_Click writes them back.
    ''' </summary>
    Dim D_Maden As Double
    Dim D_Daen As Double
    ''' <summary>
    ''' The F_ fields are running sums of the matching Stock_F columns, handled the same way as
    ''' D_Maden and D_Daen. F_PayTime counts the invoices folded into the target.
    ''' </summary>
    Dim F_Total As Double
    Dim F_SolNet As Double
    Dim F_SolH As Double
    Dim F_SolOther As Double
    Dim F_SolD As Double
    Dim F_SolPay As Double
    Dim F_SolRet As Double
    Dim F_MVAT As Double
    Dim F_PayTime As Double
    Dim F_Payment As Double

    ''' <summary>
    ''' Folds every invoice that matches DS Stock_F row i into that row and then deletes it. Returns
    ''' True once at least one invoice has been fully merged, which tells CmdOk_Click to save the
    ''' totals and reload the list.
    ''' </summary>
    Private Function Collecting(ByVal i As Integer) As Boolean
        On Error GoTo CollectFail
        Collecting = False
        ' An invoice matches when it has the same CodeInv, Money, SolM, Code, CCode, TPay,
        ' SalesMan and PayE. The Number <> test keeps the target from matching itself.
        Dim WPlus As String = " Where [CodeInv] = " & CodeInv & " And [Number] <> " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & " And [Money] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("Money").ToString) & "' And [SolM] = " & DS.Tables("Stock_F").Rows(i).Item("SolM").ToString & " And [Code] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("Code").ToString) & "' And [CCode] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("CCode").ToString) & "' And [TPay] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("TPay").ToString) & "' And [SalesMan] = '" & SqlText(DS.Tables("Stock_F").Rows(i).Item("SalesMan").ToString) & "' And [PayE] ='" & SqlText(DS.Tables("Stock_F").Rows(i).Item("PayE").ToString) & "'"
        If DatabaseType = DBType.SqlServer Then
            ' Date, SP and Send complete the key, written per backend. SQL Server gets quoted
            ' dates and quoted 'True'/'False' strings, which it converts to bit.
            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_F]" & WPlus & " And [Date] = '" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), R_Date) & "' And [SP] = '" & CBool(DS.Tables("Stock_F").Rows(i).Item("SP").ToString) & "' And [Send] = '" & CBool(DS.Tables("Stock_F").Rows(i).Item("Send").ToString) & "' Order By [Date], [NumB]", GSQLConnection)
            Adapt.Fill(DS1, "Stock_F")
        ElseIf DatabaseType = DBType.Access Then
            ' Access needs #date# literals and bare True/False keywords.
            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_F]" & WPlus & " And [Date] = #" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), R_Date) & "# And [SP] = " & CBool(DS.Tables("Stock_F").Rows(i).Item("SP").ToString) & " And [Send] = " & CBool(DS.Tables("Stock_F").Rows(i).Item("Send").ToString) & " Order By [Date], [NumB]", AccessConnection)
            AAdapt.Fill(DS1, "Stock_F")
        ElseIf DatabaseType = DBType.MySQL Then
            ' MySQL queries omit the brackets, and the shared clause is passed through
            ' Replace_MySql first.
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_F" & Replace_MySql(WPlus) & " And Date = '" & Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), R_Date) & "' And SP = " & CBool(DS.Tables("Stock_F").Rows(i).Item("SP").ToString) & " And Send = " & CBool(DS.Tables("Stock_F").Rows(i).Item("Send").ToString) & " Order By Date, NumB", MySQLConnection)
            MAdapt.Fill(DS1, "Stock_F")
        End If
        Dim I1, J1, K1 As Integer
        ' For each matching invoice, load its lines, its ACC_D row and its ACC_E entries. These
        ' Fill calls append to tables that were cleared after the previous invoice.
        For I1 = 0 To DS1.Tables("Stock_F").Rows.Count - 1
            If DatabaseType = DBType.SqlServer Then
                Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("Number").ToString & " Order By [Num]", GSQLConnection)
                Adapt.Fill(DS1, "Stock_G")
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_D] Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("NumRec").ToString, GSQLConnection)
                Adapt.Fill(DS1, "ACC_D")
                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_E] Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("NumRec").ToString & " Order By [Num]", GSQLConnection)
                Adapt.Fill(DS1, "ACC_E")
            ElseIf DatabaseType = DBType.Access Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("Number").ToString & " Order By [Num]", AccessConnection)
                AAdapt.Fill(DS1, "Stock_G")
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_D] Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("NumRec").ToString, AccessConnection)
                AAdapt.Fill(DS1, "ACC_D")
                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_E] Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("NumRec").ToString & " Order By [Num]", AccessConnection)
                AAdapt.Fill(DS1, "ACC_E")
            ElseIf DatabaseType = DBType.MySQL Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & DS1.Tables("Stock_F").Rows(I1).Item("Number").ToString & " Order By Num", MySQLConnection)
                MAdapt.Fill(DS1, "Stock_G")
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_D Where Number = " & DS1.Tables("Stock_F").Rows(I1).Item("NumRec").ToString, MySQLConnection)
                MAdapt.Fill(DS1, "ACC_D")
                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_E Where Number = " & DS1.Tables("Stock_F").Rows(I1).Item("NumRec").ToString & " Order By Num", MySQLConnection)
                MAdapt.Fill(DS1, "ACC_E")
            End If
            ' Each line of the matching invoice is either added into an equal line of the target
            ' or moved to the target.
            For J1 = 0 To DS1.Tables("Stock_G").Rows.Count - 1
                Dim WCodeStock_G As String
                ' When Users_Check(11) is set, Serial is part of the line key, so lines with
                ' different serials stay separate. Otherwise Serial is summed below.
                If Users_Check(11) Then
                    WCodeStock_G = " Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & " And [Stock] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Stock").ToString) & "' And [Code] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Code").ToString) & "' And [Serial] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Serial").ToString) & "' And [BarCode] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("BarCode").ToString) & "' And [Mensure] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Mensure").ToString) & "' And [Color] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Color").ToString) & "' And [Type] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Type").ToString) & "' And [TypeE] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("TypeE").ToString) & "' And [UPrice] = " & DS1.Tables("Stock_G").Rows(J1).Item("UPrice").ToString
                Else
                    WCodeStock_G = " Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & " And [Stock] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Stock").ToString) & "' And [Code] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Code").ToString) & "' And [BarCode] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("BarCode").ToString) & "' And [Mensure] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Mensure").ToString) & "' And [Color] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Color").ToString) & "' And [Type] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Type").ToString) & "' And [TypeE] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("TypeE").ToString) & "' And [UPrice] = " & DS1.Tables("Stock_G").Rows(J1).Item("UPrice").ToString
                End If
                If DatabaseType = DBType.SqlServer Then
                    ' Gather is also part of the key. It is appended per backend because boolean
                    ' literals differ between them.
                    WCodeStock_G &= " And Gather = '" & CBool(DS1.Tables("Stock_G").Rows(J1).Item("Gather").ToString) & "'"
                    Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G]" & WCodeStock_G, GSQLConnection)
                    Adapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = DBType.Access Then
                    WCodeStock_G &= " And Gather = " & CBool(DS1.Tables("Stock_G").Rows(J1).Item("Gather").ToString)
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G]" & WCodeStock_G, AccessConnection)
                    AAdapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = DBType.MySQL Then
                    WCodeStock_G = Replace_MySql(WCodeStock_G) & " And Gather = " & CBool(DS1.Tables("Stock_G").Rows(J1).Item("Gather").ToString)
                    MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G" & WCodeStock_G, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_G")
                End If
                ' A hit means the target already has an equal line. Only Rows(0) is used, and the
                ' table was empty before this Fill because of the Clear at the end of every pass.
                If DS.Tables("Stock_G").Rows.Count > 0 Then
                    ' Adds the two lines' values, for example Qty 2 + 3 = 5 and Total 20 + 30 =
                    ' 50, each rounded to Users_Digits.
                    CardG_Qty = Math.Round(Val(DS1.Tables("Stock_G").Rows(J1).Item("Qty").ToString) + Val(DS.Tables("Stock_G").Rows(0).Item("Qty").ToString), Users_Digits)
                    CardG_Total = Math.Round(Val(DS1.Tables("Stock_G").Rows(J1).Item("Total").ToString) + Val(DS.Tables("Stock_G").Rows(0).Item("Total").ToString), Users_Digits)
                    CardG_Maden = Math.Round(Val(DS1.Tables("Stock_G").Rows(J1).Item("TVAT").ToString) + Val(DS.Tables("Stock_G").Rows(0).Item("TVAT").ToString), Users_Digits)
                    CardG_Daen = Math.Round(Val(DS1.Tables("Stock_G").Rows(J1).Item("SolRet").ToString) + Val(DS.Tables("Stock_G").Rows(0).Item("SolRet").ToString), Users_Digits)
                    ' CardG_NumNow is always computed but is written only in the branch where
                    ' Serial is not part of the key.
                    CardG_NumNow = Math.Round(Val(DS1.Tables("Stock_G").Rows(J1).Item("Serial").ToString) + Val(DS.Tables("Stock_G").Rows(0).Item("Serial").ToString), Users_Digits)
                    ' The target line is addressed by the same key plus its own [Num], so exactly
                    ' that row is updated.
                    If Users_Check(11) Then
                        Data_UpDate("Stock_G", "[Qty] = " & CardG_Qty & ", [Total] = " & CardG_Total & ", [TVAT] = " & CardG_Maden & ", [SolRet] = " & CardG_Daen, WCodeStock_G & " And [Num] = " & DS.Tables("Stock_G").Rows(0).Item("Num").ToString)
                    Else
                        Data_UpDate("Stock_G", "[Qty] = " & CardG_Qty & ", [Serial] = '" & CardG_NumNow & "', [Total] = " & CardG_Total & ", [TVAT] = " & CardG_Maden & ", [SolRet] = " & CardG_Daen, WCodeStock_G & " And [Num] = " & DS.Tables("Stock_G").Rows(0).Item("Num").ToString)
                    End If
                Else
                    ' With no equal line, the line moves to the target: it gets the target's
                    ' Number and the next free Num. If the target had 3 lines, NumP starts at 4.
                    Data_UpDate("Stock_G", "[Number] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString & ", [Num] = " & NumP, " Where [Number] = " & DS1.Tables("Stock_G").Rows(J1).Item("Number").ToString & " And [Num] = " & DS1.Tables("Stock_G").Rows(J1).Item("Num").ToString)
                    ' The stored Stock_D has no [Number] column, so this update fails and is skipped.
                    On Error Resume Next
                    Data_UpDate("Stock_D", "[NumInv] = " & DS.Tables("Stock_F").Rows(i).Item("Number").ToString, " Where [Number] = " & DS1.Tables("Stock_G").Rows(J1).Item("Number").ToString & " And CodeB = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Code").ToString) & "' And [Type] = '" & SqlText(DS1.Tables("Stock_G").Rows(J1).Item("Type").ToString) & "'")
                    On Error GoTo CollectFail
                    ' Advances NumP so the next moved line gets a new Num, for example 4 and then
                    ' 5.
                    NumP += 1
                End If
                ' Empties the lookup so the next line's Rows.Count and Rows(0) reflect only its
                ' own query.
                DS.Tables("Stock_G").Clear()
            Next
            ' Drops this invoice's lines so the next matching invoice's Fill does not add to them.
            DS1.Tables("Stock_G").Clear()
            '****************************** **************************************************
            For K1 = 0 To DS1.Tables("ACC_E").Rows.Count - 1
                ' ACC_E entries are matched against the target's NumRec by Code and by the same
                ' Num position.
                Dim WCodeExp_E As String = " Where [Number] = " & DS.Tables("Stock_F").Rows(i).Item("NumRec").ToString & " And [Code] = '" & SqlText(DS1.Tables("ACC_E").Rows(K1).Item("Code").ToString) & "' And [Num] = " & DS1.Tables("ACC_E").Rows(K1).Item("Num").ToString
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlDataAdapter("SELECT * FROM [ACC_E]" & WCodeExp_E, GSQLConnection)
                    Adapt.Fill(DS, "ACC_E")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_E]" & WCodeExp_E, AccessConnection)
                    AAdapt.Fill(DS, "ACC_E")
                ElseIf DatabaseType = DBType.MySQL Then
                    WCodeExp_E = Replace_MySql(WCodeExp_E)
                    MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_E" & WCodeExp_E, MySQLConnection)
                    MAdapt.Fill(DS, "ACC_E")
                End If
                ' For a matching entry, the two entries' Maden and Daen are summed onto the target
                ' entry.
                If DS.Tables("ACC_E").Rows.Count > 0 Then
                    CardG_Maden = Math.Round(Val(DS1.Tables("ACC_E").Rows(K1).Item("Maden").ToString) + Val(DS.Tables("ACC_E").Rows(0).Item("Maden").ToString), Users_Digits)
                    CardG_Daen = Math.Round(Val(DS1.Tables("ACC_E").Rows(K1).Item("Daen").ToString) + Val(DS.Tables("ACC_E").Rows(0).Item("Daen").ToString), Users_Digits)
                    Data_UpDate("ACC_E", "[Maden] = " & CardG_Maden & ", [Daen] = " & CardG_Daen, WCodeExp_E)
                Else
                    ' With no matching entry, the entry is moved under the target's NumRec and
                    ' keeps its Num.
                    Data_UpDate("ACC_E", "[Number] = " & DS.Tables("Stock_F").Rows(i).Item("NumRec").ToString, " Where [Number] = " & DS1.Tables("ACC_E").Rows(K1).Item("Number").ToString & " And [Num] = " & DS1.Tables("ACC_E").Rows(K1).Item("Num").ToString)
                End If
                ' Cleared for the same reason as the Stock_G lookup above.
                DS.Tables("ACC_E").Clear()
            Next
            DS1.Tables("ACC_E").Clear()

            ' Adds the matching invoice's ACC_D amounts. Each matching invoice needs an ACC_D row;
            ' if it has none, Rows(0) raises and control jumps to CollectFail.
            D_Daen += Val(DS1.Tables("ACC_D").Rows(0).Item("Daen").ToString)
            D_Daen = Math.Round(D_Daen, Users_Digits)
            D_Maden += Val(DS1.Tables("ACC_D").Rows(0).Item("Maden").ToString)
            D_Maden = Math.Round(D_Maden, Users_Digits)
            DS1.Tables("ACC_D").Clear()
            ' One more invoice folded into the target. For example, a new target starts at 1 and
            ' reaches 3 after two merges.
            F_PayTime += 1
            '@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@@
            F_SolH = Math.Round(F_SolH + Val(DS1.Tables("Stock_F").Rows(I1).Item("SolH").ToString), Users_Digits)
            ' Header amounts are summed and rounded in the same way as the ACC_D amounts.
            F_SolD = Math.Round(F_SolD + Val(DS1.Tables("Stock_F").Rows(I1).Item("SolD").ToString), Users_Digits)
            F_MVAT = Math.Round(F_MVAT + Val(DS1.Tables("Stock_F").Rows(I1).Item("MVAT").ToString), Users_Digits)
            F_Total = Math.Round(F_Total + Val(DS1.Tables("Stock_F").Rows(I1).Item("Total").ToString), Users_Digits)
            F_SolNet = Math.Round(F_SolNet + Val(DS1.Tables("Stock_F").Rows(I1).Item("SolNet").ToString), Users_Digits)
            F_SolPay = Math.Round(F_SolPay + Val(DS1.Tables("Stock_F").Rows(I1).Item("SolPay").ToString), Users_Digits)
            F_SolRet = Math.Round(F_SolRet + Val(DS1.Tables("Stock_F").Rows(I1).Item("SolRet").ToString), Users_Digits)
            F_Payment = Math.Round(F_Payment + Val(DS1.Tables("Stock_F").Rows(I1).Item("Payment").ToString), Users_Digits)
            F_SolOther = Math.Round(F_SolOther + Val(DS1.Tables("Stock_F").Rows(I1).Item("SolOther").ToString), Users_Digits)
            '************************************************************************************
            Data_Delete("ACC_D", " Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("NumRec").ToString)
            ' Moved lines and entries already carry the target's numbers, so these deletes remove
            ' only the merged leftovers of the matching invoice. Its Stock_F header goes last, so
            ' a failure before that point leaves the invoice in place.
            Data_Delete("ACC_E", " Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("NumRec").ToString)
            ' Also removes Stock_D rows with NumInv 0, an empty CodeA and UPrice equal to the
            ' matching invoice's NumRec.
            Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & DS1.Tables("Stock_F").Rows(I1).Item("NumRec").ToString)
            Data_Delete("Stock_D", " Where [NumInv] = " & DS1.Tables("Stock_F").Rows(I1).Item("Number").ToString)
            Data_Delete("Stock_G", " Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("Number").ToString)
            Data_Delete("Stock_F", " Where [Number] = " & DS1.Tables("Stock_F").Rows(I1).Item("Number").ToString)
            ' Set after each completed invoice, so a later failure still reports the merges
            ' already done.
            Collecting = True
            ' Counts merged invoices on the progress bar. DoEvents keeps the form painting during
            ' long runs.
            Bar1.Value += 1
            System.Windows.Forms.Application.DoEvents()
        Next
        ' Empties every DS1 table so the next call starts clean.
        DS1.Clear()
        Exit Function
CollectFail:
        ' A failed step stops the run before that invoice is deleted; completed merges still count.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        ' Clears the partial state so the next call's Fill does not append to leftovers.
        DS1.Clear()
        DS.Tables("Stock_G").Clear()
        ' DS gets an ACC_E table only after the first ACC_E lookup. DS Stock_G always exists here
        ' because CmdOk_Click filled it earlier.
        If DS.Tables.Contains("ACC_E") Then DS.Tables("ACC_E").Clear()
    End Function
    ''' <summary>
    ''' After confirmation, walks the invoices in the date range. Whenever Collecting merges into
    ''' one, it saves that invoice's new totals, reloads the list and starts again from the first
    ''' invoice. The loop ends after a full pass with no merge.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        On Error GoTo CmdOk_Err
        If MsgBox(LMessage(34), vbQuestion + vbYesNo, STitle) = vbYes Then
            Me.Cursor = Cursors.WaitCursor
            Open_Net()
            ' The buttons are disabled because DoEvents during the run would otherwise let them be
            ' clicked again.
            CmdOk.Enabled = False
            CmdCancel.Enabled = False
            If DatabaseType = DBType.SqlServer Then
                ' Resets CPay for the whole range, so each invoice's PayTime restarts at 1 on its
                ' first visit in this run.
                Data_UpDate("Stock_F", "[CPay] = 0", " Where [Date] >= '" & Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & "' And [CodeInv] = " & CodeInv)
                Adapt = New SqlDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & "' And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", GSQLConnection)
                Adapt.Fill(DS, "Stock_F")
            ElseIf DatabaseType = DBType.Access Then
                Data_UpDate("Stock_F", "[CPay] = 0", " Where [Date] >= #" & Format(F_Date, R_Date) & "# And [Date] <= #" & Format(T_Date, R_Date) & "# And [CodeInv] = " & CodeInv)
                AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(F_Date, R_Date) & "# And [Date] <= #" & Format(T_Date, R_Date) & "# And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", AccessConnection)
                AAdapt.Fill(DS, "Stock_F")
            ElseIf DatabaseType = DBType.MySQL Then
                Data_UpDate("Stock_F", "[CPay] = 0", " Where [Date] >= '" & Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & "' And [CodeInv] = " & CodeInv)
                MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_F Where Date >= '" & Format(F_Date, R_Date) & "' And Date <= '" & Format(T_Date, R_Date) & "' And CodeInv = " & CodeInv & " Order By Date, NumB", MySQLConnection)
                MAdapt.Fill(DS, "Stock_F")
            End If
            Dim U, X As Integer
            ' X is the row count of the current list. It changes whenever the list is reloaded
            ' after a merge.
            X = DS.Tables("Stock_F").Rows.Count
            Bar1.Maximum = X
            U = 0
            ' A Do loop, not a For loop, because both U and X are reset inside it after each
            ' merge.
            Do Until U > X - 1
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlDataAdapter("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(U).Item("NumRec").ToString, GSQLConnection)
                    Adapt.Fill(DS, "ACC_D")
                    Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(U).Item("Number").ToString, GSQLConnection)
                    Adapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(U).Item("NumRec").ToString, AccessConnection)
                    AAdapt.Fill(DS, "ACC_D")
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(U).Item("Number").ToString, AccessConnection)
                    AAdapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_D Where Number = " & DS.Tables("Stock_F").Rows(U).Item("NumRec").ToString, MySQLConnection)
                    MAdapt.Fill(DS, "ACC_D")
                    MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & DS.Tables("Stock_F").Rows(U).Item("Number").ToString, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_G")
                End If
                ' The next free line number for lines moved into this target is its current line
                ' count + 1.
                NumP = DS.Tables("Stock_G").Rows.Count + 1
                ' Seeds the running sums with the target's own values. The target needs an ACC_D
                ' row; without one, Rows(0) raises and control goes to CmdOk_Err.
                D_Daen = Val(DS.Tables("ACC_D").Rows(0).Item("Daen").ToString)
                D_Maden = Val(DS.Tables("ACC_D").Rows(0).Item("Maden").ToString)
                F_SolH = Val(DS.Tables("Stock_F").Rows(U).Item("SolH").ToString)
                F_SolD = Val(DS.Tables("Stock_F").Rows(U).Item("SolD").ToString)
                F_MVAT = Val(DS.Tables("Stock_F").Rows(U).Item("MVAT").ToString)
                F_Total = Val(DS.Tables("Stock_F").Rows(U).Item("Total").ToString)
                F_SolNet = Val(DS.Tables("Stock_F").Rows(U).Item("SolNet").ToString)
                F_SolPay = Val(DS.Tables("Stock_F").Rows(U).Item("SolPay").ToString)
                F_SolRet = Val(DS.Tables("Stock_F").Rows(U).Item("SolRet").ToString)
                F_Payment = Val(DS.Tables("Stock_F").Rows(U).Item("Payment").ToString)
                F_SolOther = Val(DS.Tables("Stock_F").Rows(U).Item("SolOther").ToString)
                ' If CPay is nonzero, the target was already visited after a reload, so its stored
                ' PayTime count carries on.
                If Val(DS.Tables("Stock_F").Rows(U).Item("CPay").ToString) <> 0 Then
                    F_PayTime = Val(DS.Tables("Stock_F").Rows(U).Item("PayTime").ToString)
                Else
                    ' On the first visit, PayTime starts at 1 and CPay is set in the database, so
                    ' a later reload takes the branch above.
                    F_PayTime = 1
                    Data_UpDate("Stock_F", "[PayTime] = " & F_PayTime & ", [CPay] = 1", " Where [Number] = " & DS.Tables("Stock_F").Rows(U).Item("Number").ToString)
                End If
                ' These tables must be empty because Collecting reuses DS Stock_G for its per-line
                ' lookups and tests Rows.Count on them.
                DS.Tables("Stock_G").Clear()
                DS.Tables("ACC_D").Clear()
                ' U still indexes the unchanged DS Stock_F, so Rows(U) inside Collecting is the
                ' target.
                If Collecting(U) Then
                    ' Writes the accumulated ACC_D and header totals to the target.
                    Data_UpDate("ACC_D", "[Maden] = " & D_Maden & ", [Daen] = " & D_Daen, " Where [Number] = " & DS.Tables("Stock_F").Rows(U).Item("NumRec").ToString)
                    Data_UpDate("Stock_F", "[Total] = " & F_Total & ", [SolNet] = " & F_SolNet & ", [SolH] = " & F_SolH & ", [SolOther] = " & F_SolOther & ", [SolD] = " & F_SolD & ", [SolPay] = " & F_SolPay & ", [SolRet] = " & F_SolRet & ", [MVAT] = " & F_MVAT & ", [PayTime] = " & F_PayTime & ", [CPay] = 1, [Payment] = " & F_Payment, " Where [Number] = " & DS.Tables("Stock_F").Rows(U).Item("Number").ToString)
                    If DatabaseType = DBType.SqlServer Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & "' And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", GSQLConnection)
                        ' Clears every DS table before refilling, so the reload does not append to
                        ' the old list.
                        DS.Clear()
                        Adapt.Fill(DS, "Stock_F")
                    ElseIf DatabaseType = DBType.Access Then
                        AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= #" & Format(F_Date, R_Date) & "# And [Date] <= #" & Format(T_Date, R_Date) & "# And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", AccessConnection)
                        DS.Clear()
                        AAdapt.Fill(DS, "Stock_F")
                    ElseIf DatabaseType = DBType.MySQL Then
                        MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_F Where Date >= '" & Format(F_Date, R_Date) & "' And Date <= '" & Format(T_Date, R_Date) & "' And CodeInv = " & CodeInv & " Order By Date, NumB", MySQLConnection)
                        DS.Clear()
                        MAdapt.Fill(DS, "Stock_F")
                    End If
                    X = DS.Tables("Stock_F").Rows.Count
                    Bar1.Maximum = X
                    Bar1.Value = 0
                    ' Starts again from the first row, because deleted invoices shifted the row
                    ' positions and earlier targets may now have new matches.
                    U = 0
                Else
                    ' No merge for this invoice, so move on to the next one.
                    Bar1.Value += 1
                    U += 1
                    System.Windows.Forms.Application.DoEvents()
                End If
            Loop
            DS.Clear()
            Close_Net()
            Me.Cursor = Cursors.Default
            ' Set True only after a completed run. The form load resets it to False.
            PassGo = True
            CmdOk.Enabled = True
            CmdCancel.Enabled = True
            Me.Close()
        End If
        Exit Sub
CmdOk_Err:
        ' On failure, the cursor, connection and buttons are restored so the run can be retried.
        Me.Cursor = Cursors.Default : Close_Net() : DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        CmdOk.Enabled = True : CmdCancel.Enabled = True
    End Sub

    ''' <summary>
    ''' Escapes text for a quoted SQL literal by doubling single quotes. For MySQL it first doubles
    ''' backslashes, since MySQL treats the backslash as an escape character in strings: O'B\x
    ''' becomes O''B\\x.
    ''' </summary>
    Private Function SqlText(ByVal s As String) As String
        If DatabaseType = DBType.MySQL Then s = s.Replace("\", "\\")
        Return s.Replace("'", "''")
    End Function

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resets the progress bar, the result flag and the invoice type each time the form loads.
    ''' </summary>
    Private Sub FrmCollA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Bar1.Value = 0
        PassGo = False
        CodeInv = FoFo
    End Sub
End Class
