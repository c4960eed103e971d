' Merges Stock_F invoices of kind CodeInv, dated from F_Date to T_Date, that share the same Money,
' SolM, Code, CCode, TPay, SalesMan, PayE, Date, SP and Send values into one target invoice, on
' SQL Server, Access or MySQL as DatabaseType selects. CmdOk_Click loads the range ordered by Date
' and NumB, primes the running totals from one target invoice and calls Collecting. Collecting
' folds each matching invoice's Stock_G and ACC_E rows into the target, adds up its sums, then
' deletes what is left of it. Both methods share DS, DS1, the F_ and D_ accumulators and NumP, so
' the totals must be primed before each Collecting call and written back after it. After any
' successful merge the list is reloaded and the scan starts again from the first row, ending when
' a full pass merges nothing.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Public Class FrmCollE
    ''' <summary>
    ''' DS holds the invoices in the range plus one-off lookup tables, and DS1 holds the invoices
    ''' that match the current target along with their Stock_G, ACC_D and ACC_E rows. Fill appends
    ''' to a table, so each table is cleared once it has been read.
    ''' </summary>
    Dim DS, DS1 As New DataSet
    ''' <summary>
    ''' Every Stock_F query and update in this form filters on this value, and the Load handler sets
    ''' it from FoFo again.
    ''' </summary>
    Dim CodeInv As Byte = FoFo
    ''' <summary>
    ''' One adapter per backend; only the one that matches DatabaseType is ever rebuilt and used.
    ''' </summary>
    Dim Adapt As New System.Data.SqlClient.SqlDataAdapter
    Dim AAdapt As New OleDbDataAdapter
    Dim MAdapt As New MySql.Data.MySqlClient.MySqlDataAdapter
    ''' <summary>
    ''' Running totals for the target invoice: D_ for its ACC_D header, F_ for its Stock_F row.
    ''' CmdOk_Click primes them and Collecting adds each merged invoice into them.
    ''' </summary>
    Dim D_Maden, D_Daen, F_Total, F_SolNet, F_SolH, F_SolOther, F_SolD, F_SolPay As Double, _
        F_SolRet, F_MVAT, F_PayTime, F_Payment As Double

    ''' <summary>
    ''' Makes text safe to embed between single quotes in the SQL built here by doubling each quote,
    ''' for example O'Neil becomes O''Neil. On MySQL, where a backslash escapes the next character
    ''' inside a string literal, backslashes are doubled as well. Numeric fields are concatenated
    ''' without passing through here.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Dim s As String = value
        If DatabaseType = DBType.MySQL Then s = s.Replace("\", "\\")
        Return s.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Merges into row i of DS Stock_F every other invoice that matches it and returns True once at
    ''' least one of them has been fully merged and deleted. It relies on the caller having primed
    ''' the accumulators and NumP and having cleared DS Stock_G, because the lookups here test
    ''' Rows(0) of that table.
    ''' </summary>
    Private Function Collecting(ByVal i As Integer) As Boolean
        On Error GoTo CollectFail
        Dim gg1, t As Integer, t3 As String, Collect As Boolean = False
        ' This match key leaves out the target through Number <> and requires equal text and
        ' numeric fields. The date and the SP and Send flags are added for each backend below
        ' because their literal syntax differs.
        t3 = " Where [CodeInv] = " & CodeInv & " And [Number] <> " & _
            DS.Tables("Stock_F").Rows(i)("Number").ToString & _
            " And [Money] = '" & SqlText(DS.Tables("Stock_F").Rows(i)("Money").ToString) & _
            "' And [SolM] = " & DS.Tables("Stock_F").Rows(i)("SolM").ToString & _
            " And [Code] = '" & SqlText(DS.Tables("Stock_F").Rows(i)("Code").ToString) & _
            "' And [CCode] = '" & SqlText(DS.Tables("Stock_F").Rows(i)("CCode").ToString) & _
            "' And [TPay] = '" & SqlText(DS.Tables("Stock_F").Rows(i)("TPay").ToString) & _
            "' And [SalesMan] = '" & SqlText(DS.Tables("Stock_F").Rows(i)("SalesMan").ToString) & _
            "' And [PayE] ='" & SqlText(DS.Tables("Stock_F").Rows(i)("PayE").ToString) & "'"

        ' SQL Server takes the date and the flags as quoted strings, with flags written as 'True'
        ' or 'False'. Access uses #date# and bare True or False. MySQL gets the key through
        ' Replace_MySql and unbracketed names.
        If DatabaseType = DBType.SqlServer Then
            Adapt = New SqlDataAdapter("SELECT * FROM [Stock_F]" & t3 & _
                " And [Date] = '" & Format(CDate(DS.Tables("Stock_F").Rows(i)("Date").ToString), R_Date) & _
                "' And [SP] = '" & CBool(DS.Tables("Stock_F").Rows(i)("SP").ToString) & _
                "' And [Send] = '" & CBool(DS.Tables("Stock_F").Rows(i)("Send").ToString) & _
                "' Order By [Date], [NumB]", GSQLConnection)
            Adapt.Fill(DS1, "Stock_F")
        ElseIf DatabaseType = DBType.Access Then
            AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_F]" & t3 & _
                " And [Date] = #" & Format(CDate(DS.Tables("Stock_F").Rows(i)("Date").ToString), R_Date) & _
                "# And [SP] = " & CBool(DS.Tables("Stock_F").Rows(i)("SP").ToString) & " And [Send] = " & _
                CBool(DS.Tables("Stock_F").Rows(i)("Send").ToString) & _
                " Order By [Date], [NumB]", AccessConnection)
            AAdapt.Fill(DS1, "Stock_F")
        ElseIf DatabaseType = DBType.MySQL Then
            MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_F" & Replace_MySql(t3) & _
                " And Date = '" & Format(CDate(DS.Tables("Stock_F").Rows(i)("Date").ToString), R_Date) & _
                "' And SP = " & CBool(DS.Tables("Stock_F").Rows(i)("SP").ToString) & " And Send = " & _
                CBool(DS.Tables("Stock_F").Rows(i)("Send").ToString) & _
                " Order By Date, NumB", MySQLConnection)
            MAdapt.Fill(DS1, "Stock_F")
        End If

        ' For each matching invoice, its Stock_G lines are fetched by Number, and its ACC_D header
        ' and ACC_E rows by NumRec.
        For gg1 = 0 To DS1.Tables("Stock_F").Rows.Count - 1

            If DatabaseType = DBType.SqlServer Then
                Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & _
                    DS1.Tables("Stock_F").Rows(gg1)("Number").ToString & _
                    " Order By [Num]", GSQLConnection)
                Adapt.Fill(DS1, "Stock_G")

                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_D] Where [Number] = " & _
                    DS1.Tables("Stock_F").Rows(gg1)("NumRec").ToString, GSQLConnection)
                Adapt.Fill(DS1, "ACC_D")

                Adapt = New SqlDataAdapter("SELECT * FROM [ACC_E] Where [Number] = " & _
                    DS1.Tables("Stock_F").Rows(gg1)("NumRec").ToString & _
                    " Order By [Num]", GSQLConnection)
                Adapt.Fill(DS1, "ACC_E")

            ElseIf DatabaseType = DBType.Access Then
                AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & _
                    DS1.Tables("Stock_F").Rows(gg1)("Number").ToString & _
                    " Order By [Num]", AccessConnection)
                AAdapt.Fill(DS1, "Stock_G")

                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_D] Where [Number] = " & _
                    DS1.Tables("Stock_F").Rows(gg1)("NumRec").ToString, AccessConnection)
                AAdapt.Fill(DS1, "ACC_D")

                AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_E] Where [Number] = " & _
                    DS1.Tables("Stock_F").Rows(gg1)("NumRec").ToString & _
                    " Order By [Num]", AccessConnection)
                AAdapt.Fill(DS1, "ACC_E")

            ElseIf DatabaseType = DBType.MySQL Then
                MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & _
                    DS1.Tables("Stock_F").Rows(gg1)("Number").ToString & _
                    " Order By Num", MySQLConnection)
                MAdapt.Fill(DS1, "Stock_G")

                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_D Where Number = " & _
                    DS1.Tables("Stock_F").Rows(gg1)("NumRec").ToString, MySQLConnection)
                MAdapt.Fill(DS1, "ACC_D")

                MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_E Where Number = " & _
                    DS1.Tables("Stock_F").Rows(gg1)("NumRec").ToString & _
                    " Order By Num", MySQLConnection)
                MAdapt.Fill(DS1, "ACC_E")
            End If


            ' Each line of the merged invoice is looked up in the target invoice by item identity
            ' and unit price. Whether Serial is part of that identity depends on Users_Check(11).
            For t = 0 To DS1.Tables("Stock_G").Rows.Count - 1

                If Users_Check(11) = True Then
                    t3 = " Where [Number] = " & DS.Tables("Stock_F").Rows(i)("Number").ToString & _
                        " And [Stock] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Stock").ToString) & _
                        "' And [Code] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Code").ToString) & _
                        "' And [Serial] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Serial").ToString) & _
                        "' And [BarCode] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("BarCode").ToString) & _
                        "' And [Mensure] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Mensure").ToString) & _
                        "' And [Color] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Color").ToString) & _
                        "' And [Type] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Type").ToString) & _
                        "' And [TypeE] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("TypeE").ToString) & _
                        "' And [UPrice] = " & DS1.Tables("Stock_G").Rows(t)("UPrice").ToString
                Else
                    t3 = " Where [Number] = " & DS.Tables("Stock_F").Rows(i)("Number").ToString & _
                        " And [Stock] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Stock").ToString) & _
                        "' And [Code] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Code").ToString) & _
                        "' And [BarCode] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("BarCode").ToString) & _
                        "' And [Mensure] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Mensure").ToString) & _
                        "' And [Color] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Color").ToString) & _
                        "' And [Type] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Type").ToString) & _
                        "' And [TypeE] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("TypeE").ToString) & _
                        "' And [UPrice] = " & DS1.Tables("Stock_G").Rows(t)("UPrice").ToString
                End If
                ' Gather completes the key; SQL Server compares it as the string 'True' or
                ' 'False'. The finished t3 is also the Where clause of the update below, so on
                ' MySQL it keeps its Replace_MySql form.
                If DatabaseType = DBType.SqlServer Then
                    t3 = t3 & " And Gather = '" & CBool(DS1.Tables("Stock_G").Rows(t)("Gather").ToString) & "'"

                    Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G]" & t3, GSQLConnection)
                    Adapt.Fill(DS, "Stock_G")

                ElseIf DatabaseType = DBType.Access Then
                    t3 = t3 & " And Gather = " & CBool(DS1.Tables("Stock_G").Rows(t)("Gather").ToString)

                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G]" & t3, AccessConnection)
                    AAdapt.Fill(DS, "Stock_G")

                ElseIf DatabaseType = DBType.MySQL Then
                    t3 = Replace_MySql(t3) & " And Gather = " & CBool(DS1.Tables("Stock_G").Rows(t)("Gather").ToString)

                    MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G" & t3, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_G")
                End If

                ' A matching target line absorbs the merged line's amounts. For example, target
                ' Qty 2 and Total 20 plus merged Qty 3 and Total 30 give Qty 5 and Total 50,
                ' rounded to Users_Digits.
                If DS.Tables("Stock_G").Rows.Count > 0 Then
                    CardG_Qty = Math.Round(Val(DS1.Tables("Stock_G").Rows(t)("Qty").ToString) + Val(DS.Tables("Stock_G").Rows(0)("Qty").ToString), Users_Digits)
                    CardG_Total = Math.Round(Val(DS1.Tables("Stock_G").Rows(t)("Total").ToString) + Val(DS.Tables("Stock_G").Rows(0)("Total").ToString), Users_Digits)
                    CardG_Maden = Math.Round(Val(DS1.Tables("Stock_G").Rows(t)("TVAT").ToString) + Val(DS.Tables("Stock_G").Rows(0)("TVAT").ToString), Users_Digits)
                    CardG_Daen = Math.Round(Val(DS1.Tables("Stock_G").Rows(t)("SolRet").ToString) + Val(DS.Tables("Stock_G").Rows(0)("SolRet").ToString), Users_Digits)
                    CardG_NumNow = Math.Round(Val(DS1.Tables("Stock_G").Rows(t)("Serial").ToString) + Val(DS.Tables("Stock_G").Rows(0)("Serial").ToString), Users_Digits)
                    ' When Serial is part of the match key, it is already equal and is left
                    ' unchanged. Otherwise the two Serial values are added as numbers and written
                    ' back as text.
                    If Users_Check(11) = True Then
                        Data_UpDate("Stock_G", "[Qty] = " & CardG_Qty & ", [Total] = " & CardG_Total & ", [TVAT] = " & _
                            CardG_Maden & ", [SolRet] = " & CardG_Daen, t3 & " And [Num] = " & _
                            DS.Tables("Stock_G").Rows(0)("Num").ToString)
                    Else
                        Data_UpDate("Stock_G", "[Qty] = " & CardG_Qty & ", [Serial] = '" & _
                            CardG_NumNow & "', [Total] = " & CardG_Total & ", [TVAT] = " & _
                            CardG_Maden & ", [SolRet] = " & CardG_Daen, t3 & " And [Num] = " & _
                            DS.Tables("Stock_G").Rows(0)("Num").ToString)
                    End If
                Else
                    ' With no matching line, the merged line is moved under the target's Number as
                    ' line NumP. For example, a target with 3 lines gets the moved lines numbered
                    ' 4, 5 and onward. NumP keeps counting across every invoice merged in this
                    ' call.
                    Data_UpDate("Stock_G", "[Number] = " & DS.Tables("Stock_F").Rows(i)("Number").ToString & _
                        ", [Num] = " & NumP, " Where [Number] = " & _
                        DS1.Tables("Stock_G").Rows(t)("Number").ToString & " And [Num] = " & _
                        DS1.Tables("Stock_G").Rows(t)("Num").ToString)
                    ' Stock_D rows tied to the moved line are pointed at invoice i through NumInv.
                    ' The stored Stock_D has no [Number] column, so this update fails and is skipped.
                    On Error Resume Next
                    Data_UpDate("Stock_D", "[NumInv] = " & DS.Tables("Stock_F").Rows(i)("Number").ToString, _
                        " Where [Number] = " & DS1.Tables("Stock_G").Rows(t)("Number").ToString & _
                        " And CodeB = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Code").ToString) & _
                        "' And [Type] = '" & SqlText(DS1.Tables("Stock_G").Rows(t)("Type").ToString) & "'")
                    ' Turns the error trap back on, so later failures jump to CollectFail instead
                    ' of being passed over silently.
                    On Error GoTo CollectFail
                    NumP = NumP + 1
                End If
                ' Emptied so the next line's lookup sees only its own result in Rows(0).
                DS.Tables("Stock_G").Clear()
            Next
            DS1.Tables("Stock_G").Clear()
            ' ACC_E rows are matched to the target's entries by NumRec, Code and Num. Equal rows
            ' are summed and the rest are moved, the same way as the lines above.
            For t = 0 To DS1.Tables("ACC_E").Rows.Count - 1
                t3 = " Where [Number] = " & DS.Tables("Stock_F").Rows(i)("NumRec").ToString & _
                    " And [Code] = '" & SqlText(DS1.Tables("ACC_E").Rows(t)("Code").ToString) & _
                    "' And [Num] = " & DS1.Tables("ACC_E").Rows(t)("Num").ToString
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlDataAdapter("SELECT * FROM [ACC_E]" & t3, GSQLConnection)
                    Adapt.Fill(DS, "ACC_E")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_E]" & t3, AccessConnection)
                    AAdapt.Fill(DS, "ACC_E")
                ElseIf DatabaseType = DBType.MySQL Then
                    t3 = Replace_MySql(t3)
                    MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_E" & t3, MySQLConnection)
                    MAdapt.Fill(DS, "ACC_E")
                End If

                ' Example: a target entry with Maden 100 and a merged entry with Maden 50 leave
                ' Maden 150 on the target, with the merged row deleted further down.
                If DS.Tables("ACC_E").Rows.Count > 0 Then
                    CardG_Maden = Math.Round(Val(DS1.Tables("ACC_E").Rows(t)("Maden").ToString) + Val(DS.Tables("ACC_E").Rows(0)("Maden").ToString), Users_Digits)
                    CardG_Daen = Math.Round(Val(DS1.Tables("ACC_E").Rows(t)("Daen").ToString) + Val(DS.Tables("ACC_E").Rows(0)("Daen").ToString), Users_Digits)
                    Data_UpDate("ACC_E", "[Maden] = " & CardG_Maden & ", [Daen] = " & CardG_Daen, t3)
                Else
                    ' The moved entry keeps its Num and only its Number changes to the target's
                    ' NumRec.
                    Data_UpDate("ACC_E", "[Number] = " & DS.Tables("Stock_F").Rows(i)("NumRec").ToString, " Where [Number] = " & _
                        DS1.Tables("ACC_E").Rows(t)("Number").ToString & " And [Num] = " & _
                        DS1.Tables("ACC_E").Rows(t)("Num").ToString)
                End If
                DS.Tables("ACC_E").Clear()
            Next
            DS1.Tables("ACC_E").Clear()

            ' An invoice whose ACC_D header is missing makes Rows(0) fail here, which sends
            ' control to CollectFail before that invoice is deleted.
            D_Daen = Math.Round(D_Daen + Val(DS1.Tables("ACC_D").Rows(0)("Daen").ToString), Users_Digits)
            D_Maden = Math.Round(D_Maden + Val(DS1.Tables("ACC_D").Rows(0)("Maden").ToString), Users_Digits)
            ' Cleared so the next merged invoice's header is Rows(0).
            DS1.Tables("ACC_D").Clear()
            ' F_PayTime counts the invoices folded into the target. It starts at 1 in CmdOk_Click,
            ' so merging two invoices into it gives 3.
            F_PayTime = F_PayTime + 1

            F_SolH = Math.Round(F_SolH + Val(DS1.Tables("Stock_F").Rows(gg1)("SolH").ToString), Users_Digits)
            F_SolD = Math.Round(F_SolD + Val(DS1.Tables("Stock_F").Rows(gg1)("SolD").ToString), Users_Digits)
            F_MVAT = Math.Round(F_MVAT + Val(DS1.Tables("Stock_F").Rows(gg1)("MVAT").ToString), Users_Digits)
            F_Total = Math.Round(F_Total + Val(DS1.Tables("Stock_F").Rows(gg1)("Total").ToString), Users_Digits)
            F_SolNet = Math.Round(F_SolNet + Val(DS1.Tables("Stock_F").Rows(gg1)("SolNet").ToString), Users_Digits)
            F_SolPay = Math.Round(F_SolPay + Val(DS1.Tables("Stock_F").Rows(gg1)("SolPay").ToString), Users_Digits)
            F_SolRet = Math.Round(F_SolRet + Val(DS1.Tables("Stock_F").Rows(gg1)("SolRet").ToString), Users_Digits)
            F_Payment = Math.Round(F_Payment + Val(DS1.Tables("Stock_F").Rows(gg1)("Payment").ToString), Users_Digits)
            F_SolOther = Math.Round(F_SolOther + Val(DS1.Tables("Stock_F").Rows(gg1)("SolOther").ToString), Users_Digits)

            ' These deletes run only after the moves above, so rows already re-pointed to the
            ' target survive. Only the rows that were summed into target rows remain under the
            ' merged invoice's numbers and are removed, and the merged Stock_F row goes last.
            Data_Delete("ACC_D", " Where [Number] = " & DS1.Tables("Stock_F").Rows(gg1)("NumRec").ToString)
            Data_Delete("ACC_E", " Where [Number] = " & DS1.Tables("Stock_F").Rows(gg1)("NumRec").ToString)
            Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & _
                DS1.Tables("Stock_F").Rows(gg1)("NumRec").ToString)
            Data_Delete("Stock_D", " Where [NumInv] = " & DS1.Tables("Stock_F").Rows(gg1)("Number").ToString)
            Data_Delete("Stock_G", " Where [Number] = " & DS1.Tables("Stock_F").Rows(gg1)("Number").ToString)
            Data_Delete("Stock_F", " Where [Number] = " & DS1.Tables("Stock_F").Rows(gg1)("Number").ToString)
            Collect = True

            ' Progress moves forward once for each invoice merged, and DoEvents keeps the form
            ' painting during long runs.
            Bar1.Value = Bar1.Value + 1
            Application.DoEvents()
        Next
        ' Clears every DS1 table, Stock_F included, so the next call's Fill starts empty.
        DS1.Clear()
        Return Collect
CollectFail:
        ' A failed step stops the run before that invoice is deleted; completed merges still count.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        DS1.Clear()
        DS.Tables("Stock_G").Clear()
        If DS.Tables.Contains("ACC_E") Then DS.Tables("ACC_E").Clear()
        Return Collect
    End Function

    ''' <summary>
    ''' Drives the whole merge after a yes or no prompt: it opens the connection, disables both
    ''' buttons, loads the range, and for each invoice primes the accumulators, calls Collecting and
    ''' writes the totals back. Any error ends the run through CmdOk_Err.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        On Error GoTo CmdOk_Err

        Dim t1 As Integer, t2 As Integer
        If MsgBox(LMessage(34), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Open_Net()
            CmdOk.Enabled = False : CmdCancel.Enabled = False
            If DatabaseType = DBType.SqlServer Then
                ' Every invoice in the range starts with CPay 0, which marks it as not yet visited
                ' in this run; see the PayTime step below.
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
            t2 = DS.Tables("Stock_F").Rows.Count
            Bar1.Maximum = t2
            t1 = 0
            ' Runs until a full pass over the current list merges nothing. An empty range ends the
            ' loop at once.
            Do Until t1 > t2 - 1
                If DatabaseType = DBType.SqlServer Then
                    Adapt = New SqlDataAdapter("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(t1)("NumRec").ToString, GSQLConnection)
                    Adapt.Fill(DS, "ACC_D")
                    Adapt = New SqlDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(t1)("Number").ToString, GSQLConnection)
                    Adapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = DBType.Access Then
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [ACC_D] Where [Number] = " & DS.Tables("Stock_F").Rows(t1)("NumRec").ToString, AccessConnection)
                    AAdapt.Fill(DS, "ACC_D")
                    AAdapt = New OleDbDataAdapter("SELECT * FROM [Stock_G] Where [Number] = " & DS.Tables("Stock_F").Rows(t1)("Number").ToString, AccessConnection)
                    AAdapt.Fill(DS, "Stock_G")
                ElseIf DatabaseType = DBType.MySQL Then
                    MAdapt = New MySqlDataAdapter("SELECT * FROM ACC_D Where Number = " & DS.Tables("Stock_F").Rows(t1)("NumRec").ToString, MySQLConnection)
                    MAdapt.Fill(DS, "ACC_D")
                    MAdapt = New MySqlDataAdapter("SELECT * FROM Stock_G Where Number = " & DS.Tables("Stock_F").Rows(t1)("Number").ToString, MySQLConnection)
                    MAdapt.Fill(DS, "Stock_G")
                End If
                ' The target's current line count plus one becomes the first Num for lines moved
                ' in by Collecting.
                NumP = DS.Tables("Stock_G").Rows.Count + 1
                D_Daen = Val(DS.Tables("ACC_D").Rows(0)("Daen").ToString)
                D_Maden = Val(DS.Tables("ACC_D").Rows(0)("Maden").ToString)
                F_SolH = Val(DS.Tables("Stock_F").Rows(t1)("SolH").ToString)
                F_SolD = Val(DS.Tables("Stock_F").Rows(t1)("SolD").ToString)
                F_MVAT = Val(DS.Tables("Stock_F").Rows(t1)("MVAT").ToString)
                F_Total = Val(DS.Tables("Stock_F").Rows(t1)("Total").ToString)
                F_SolNet = Val(DS.Tables("Stock_F").Rows(t1)("SolNet").ToString)
                F_SolPay = Val(DS.Tables("Stock_F").Rows(t1)("SolPay").ToString)
                F_SolRet = Val(DS.Tables("Stock_F").Rows(t1)("SolRet").ToString)
                F_Payment = Val(DS.Tables("Stock_F").Rows(t1)("Payment").ToString)
                F_SolOther = Val(DS.Tables("Stock_F").Rows(t1)("SolOther").ToString)
                ' On an invoice's first visit, PayTime starts at 1 and CPay is set to 1. After a
                ' merge the list is reloaded and the scan restarts, so a revisited target keeps
                ' its stored PayTime, such as 3, instead of being reset to 1.
                If Val(DS.Tables("Stock_F").Rows(t1)("CPay").ToString) <> 0 Then
                    F_PayTime = Val(DS.Tables("Stock_F").Rows(t1)("PayTime").ToString)
                Else
                    F_PayTime = 1
                    Data_UpDate("Stock_F", "[PayTime] = " & F_PayTime & ", [CPay] = 1", " Where [Number] = " & _
                                DS.Tables("Stock_F").Rows(t1)("Number").ToString)
                End If

                ' Collecting looks up target lines in these same DS tables and reads Rows(0), so
                ' this invoice's rows must be gone first.
                DS.Tables("Stock_G").Clear()
                DS.Tables("ACC_D").Clear()

                ' After a merge, the target's header and Stock_F totals are overwritten with the
                ' accumulated sums. The list is then reloaded, because merged invoices were
                ' deleted and the row indexes no longer match.
                If Collecting(t1) = True Then
                    Data_UpDate("ACC_D", "[Maden] = " & D_Maden & ", [Daen] = " & D_Daen, _
                                " Where [Number] = " & DS.Tables("Stock_F").Rows(t1)("NumRec").ToString)
                    Data_UpDate("Stock_F", "[Total] = " & F_Total & ", [SolNet] = " & F_SolNet & ", [SolH] = " & _
                        F_SolH & ", [SolOther] = " & F_SolOther & ", [SolD] = " & F_SolD & ", [SolPay] = " & F_SolPay & ", [SolRet] = " & F_SolRet & _
                        ", [MVAT] = " & F_MVAT & ", [PayTime] = " & F_PayTime & ", [CPay] = 1, [Payment] = " & F_Payment, _
                        " Where [Number] = " & DS.Tables("Stock_F").Rows(t1)("Number").ToString)
                    If DatabaseType = DBType.SqlServer Then
                        Adapt = New SqlDataAdapter("SELECT * FROM [Stock_F] Where [Date] >= '" & Format(F_Date, R_Date) & "' And [Date] <= '" & Format(T_Date, R_Date) & "' And [CodeInv] = " & CodeInv & " Order By [Date], [NumB]", GSQLConnection)
                        ' DS.Clear empties every table, so Fill does not append to the stale list.
                        ' Restarting at t1 = 0 revisits earlier invoices, which merge nothing and
                        ' are passed over.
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
                    t2 = DS.Tables("Stock_F").Rows.Count
                    Bar1.Maximum = t2 : Bar1.Value = 0 : t1 = 0
                Else
                    ' No merge for this invoice, so the scan moves to the next row without
                    ' reloading.
                    Bar1.Value = Bar1.Value + 1
                    t1 = t1 + 1
                    Application.DoEvents()
                End If

            Loop
            DS.Clear()
            Close_Net() : Me.Cursor = Cursors.Default
            ' PassGo is set to True only here, after a completed run. The Load handler resets it
            ' to False, so an error or a cancel leaves it False.
            PassGo = True : CmdOk.Enabled = True : CmdCancel.Enabled = True
            Me.Close()
        End If
        Exit Sub
CmdOk_Err:
        ' The buttons are turned back on so the user can run it again or cancel. Merges already
        ' finished before the error stay in the database.
        Me.Cursor = Cursors.Default : Close_Net() : DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle)
        CmdOk.Enabled = True : CmdCancel.Enabled = True
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Resets the progress bar and the success flag, and reloads the invoice kind, each time the
    ''' form opens.
    ''' </summary>
    Private Sub FrmCollE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Bar1.Value = 0 : PassGo = False : CodeInv = FoFo
    End Sub
End Class
