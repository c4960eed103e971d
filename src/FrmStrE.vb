''' <summary>
''' Rebuilds stored account numbers and balances from the data already in the database. Clicking OK
''' runs up to four passes in a fixed order, one for each ticked box: the first copies account
''' numbers into every table that refers to an account by code; the second does the same for stock
''' items and also refreshes their names and groups; the third zeroes account balances and replays
''' the posted journal lines; the fourth zeroes item balances and replays the stock invoice lines.
''' One connection opened by Open_Net serves every pass and is closed on both exit paths. The
''' form-level tables hold each pass's rows until that pass ends, and the numeric fields carry
''' running totals from row to row in the fourth pass.
''' </summary>
Public Class FrmStrE
    ''' <summary>
    ''' Holds the rows read for the first two passes. It is cleared after each of them, so the next
    ''' read starts empty.
    ''' </summary>
    Dim DS As New DataSet
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    Dim DT3 As New DataTable
    ''' <summary>
    ''' The invoice number of the purchase-type row being replayed in the fourth pass. When it
    ''' changes, SumRate starts again from zero.
    ''' </summary>
    Dim Number As Integer = 0
    ''' <summary>
    ''' R is the share of invoice-level charges worked out for one line. SolRet is passed to the
    ''' balance routines and its value is then written back per line. SumRate is the running sum of
    ''' SolRet over the lines of the current invoice.
    ''' </summary>
    Dim Rased1, Rased2, R, SumRate, SolRet As Double
    ''' <summary>
    ''' Runs the ticked passes in the order 1 to 4, whatever the order in which the boxes were
    ''' ticked. On success the form closes; an error leaves it open.
    ''' </summary>
    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' A failing statement stops the run. The error is shown, the controls are re-enabled
        ' and the form stays open.
        On Error GoTo ErrHandler
        Dim I, J, K, Y As Integer
        Dim CodeText As String
        ' The buttons and boxes are disabled because the loops call Application.DoEvents. Without
        ' this, a second click could start a nested run while the first one is still writing.
        Cursor = Cursors.WaitCursor
        Open_Net()
        CmdOk.Enabled = False
        CmdCancel.Enabled = False
        Check1.Enabled = False
        Check2.Enabled = False
        Check3.Enabled = False
        Check4.Enabled = False
        If Check1.Checked Then
            Label1.Text = "Arrangement Customers && Suppliers Numbers ..."
            Read_To_DataSet("SELECT * FROM [ACC_A]", "ACC_A", DS)
            Read_To_DataSet("SELECT * FROM [ACC_B]", "ACC_B", DS)
            ' The bar's maximum is the row count, and the value set to I + 1 reaches it on the
            ' last row. With no rows the loop body never runs.
            Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
            For I = 0 To DS.Tables("ACC_A").Rows.Count - 1
                tCode = DS.Tables("ACC_A").Rows(I)("Code").ToString
                T_NumRec = DS.Tables("ACC_A").Rows(I)("Number").ToString
                ' Apostrophes are doubled because the code text is embedded in a quoted SQL
                ' literal, so O'Brien becomes O''Brien. T_NumRec is concatenated without quotes
                ' and is taken as a number.
                CodeText = Replace(tCode, "'", "''")
                ' Each update sets a number column on every row whose matching code column equals
                ' this account's code. A table with several code columns, such as Code1 to Code14
                ' in Constants, gets one update per column, because an account may appear in any
                ' of them. That makes 27 updates per account row.
                Data_UpDate("ACC_D", "[NumCodeD] = " & T_NumRec, " Where [CodeD] = '" & CodeText & "'")
                Data_UpDate("ACC_E", "[NumCode] = " & T_NumRec, " Where [Code] = '" & CodeText & "'")
                Data_UpDate("ACC_K", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & CodeText & "'")
                Data_UpDate("ACC_K", "[NumCode2] = " & T_NumRec, " Where [Code2] = '" & CodeText & "'")
                Data_UpDate("ACC_K", "[NumCode3] = " & T_NumRec, " Where [Code3] = '" & CodeText & "'")
                Data_UpDate("ACC_S", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & CodeText & "'")
                Data_UpDate("ACC_S", "[NumCode2] = " & T_NumRec, " Where [Code2] = '" & CodeText & "'")
                Data_UpDate("Emp_B", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & CodeText & "'")
                Data_UpDate("Emp_B", "[NumCode2] = " & T_NumRec, " Where [Code2] = '" & CodeText & "'")
                Data_UpDate("Emp_B", "[NumCode3] = " & T_NumRec, " Where [Code3] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode2] = " & T_NumRec, " Where [Code2] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode3] = " & T_NumRec, " Where [Code3] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode4] = " & T_NumRec, " Where [Code4] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode5] = " & T_NumRec, " Where [Code5] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode6] = " & T_NumRec, " Where [Code6] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode7] = " & T_NumRec, " Where [Code7] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode8] = " & T_NumRec, " Where [Code8] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode9] = " & T_NumRec, " Where [Code9] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode10] = " & T_NumRec, " Where [Code10] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode11] = " & T_NumRec, " Where [Code11] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode12] = " & T_NumRec, " Where [Code12] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode13] = " & T_NumRec, " Where [Code13] = '" & CodeText & "'")
                Data_UpDate("Constants", "[NumCode14] = " & T_NumRec, " Where [Code14] = '" & CodeText & "'")
                Data_UpDate("Stock_F", "[NumCode] = " & T_NumRec, " Where [Code] = '" & CodeText & "'")
                Data_UpDate("Stock_J", "[NumCode] = " & T_NumRec, " Where [Code] = '" & CodeText & "'")
                Data_UpDate("Stock_L", "[NumCode] = " & T_NumRec, " Where [Code] = '" & CodeText & "'")
                Bar1.Value = I + 1
                ' DoEvents lets the form repaint the label and bar during the long loop.
                Application.DoEvents()
            Next
            DS.Clear()
        End If
        If Check2.Checked Then
            Label1.Text = "Arrangement Products && Groups Numbers ..."
            Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
            Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
            For J = 0 To DS.Tables("Stock_A").Rows.Count - 1
                tCode = DS.Tables("Stock_A").Rows(J)("Code").ToString
                T_NumRec = DS.Tables("Stock_A").Rows(J)("Number").ToString
                CodeText = Replace(tCode, "'", "''")
                ' Rows of Stock_A whose group code equals this item's code receive this item's
                ' number as their group number.
                Data_UpDate("Stock_A", "[NumG] = " & T_NumRec, " Where [CodeG] = '" & CodeText & "'")
                ' Stock_C rows for the item get the new number and name, but rows whose NumCode is
                ' already 0 are left untouched.
                Data_UpDate("Stock_C", "[NumCode] = " & T_NumRec & ", [Name] = '" & Replace(DS.Tables("Stock_A").Rows(J)("NameA").ToString, "'", "''") & "'", " Where [Code] = '" & CodeText & "' And [NumCode] <> 0")
                ' Stock_G rows get number, group and name, except rows whose SGroup is '*'.
                Data_UpDate("Stock_G", "[NumCode] = " & T_NumRec & ", [SGroup] = '" & Replace(DS.Tables("Stock_A").Rows(J)("SGroup").ToString, "'", "''") & "', [Name] = '" & Replace(DS.Tables("Stock_A").Rows(J)("NameA").ToString, "'", "''") & "'", " Where [Code] = '" & CodeText & "' And [SGroup] <> '*'")
                Bar1.Value = J + 1
                Application.DoEvents()
            Next
            DS.Clear()
        End If
        If Check3.Checked Then
            Label1.Text = "Arrangement Customers && Suppliers Balance ..."
            ' The replay below rebuilds the paid amounts and the account totals from the posted
            ' entries, so they are reset first.
            Data_UpDate("ACC_K", "[SolPay] = 0", "")
            Data_UpDate("Stock_F", "[SolPay] = 0", "")
            ' Invoices with CodeInv 8 get their paid amount again from SolD: the full amount when
            ' PayE is 'Cash' and 0 when it is 'Credit'. SolPay is set to SolD in both cases.
            Data_UpDate("Stock_F", "[Payment] = [SolD], [SolPay] = [SolD]", " Where [CodeInv] = 8 And [PayE] = 'Cash'")
            Data_UpDate("Stock_F", "[Payment] = 0, [SolPay] = [SolD]", " Where [CodeInv] = 8 And [PayE] = 'Credit'")
            Data_UpDate("Stock_L", "[SolD] = 0", "")
            Data_UpDate("ACC_A", "[Rased] = 0, [SRased] = '', [SRasedE] = '', [Maden] = 0, [Daen] = 0, [Bak] = 0", "")
            ' The same query is sent through whichever provider DatabaseType selects; the MySQL
            ' text drops the square-bracket quoting. If none of the three matches, DT1 stays empty
            ' and the loop below does nothing.
            If DatabaseType = DBType.SqlServer Then
                ' Only entries with the fixed SSend value are read. They are ordered by date, then
                ' entry number, then line, so balances are rebuilt in posting order.
                GSQLCmd = New SqlClient.SqlCommand("SELECT * From ACC_D_E WHERE [SSend] = 'مرحل' Order By [Date], [Number], [Num]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                ' DataTable.Load adds rows to whatever is already in the table, so DT1 is cleared
                ' at the end of the pass and in the handler.
                DT1.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDb.OleDbCommand("SELECT * From ACC_D_E WHERE [SSend] = 'مرحل' Order By [Date], [Number], [Num]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT1.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * From ACC_D_E WHERE SSend = 'مرحل' Order By Date, Number, Num", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT1.Load(MyDR)
                MyDR.Close()
            End If
            Bar1.Maximum = DT1.Rows.Count
            For K = 0 To DT1.Rows.Count - 1
                ' A line counts as a debit when E_Maden is non-zero and as a credit otherwise; a
                ' line with both amounts set is handled only as a debit. Val returns 0 for empty
                ' or non-numeric text, so a line with neither amount is skipped.
                If Val(DT1.Rows(K)("E_Maden").ToString) <> 0 Then
                    ' In the debit branch the line's own account is passed with True and the
                    ' counter account CodeD with False. The credit branch below reverses both
                    ' flags.
                    Make_HR(Val(DT1.Rows(K)("E_Maden").ToString), Val(DT1.Rows(K)("E_SolM").ToString), DT1.Rows(K)("E_Money").ToString, True, DT1.Rows(K)("E_Code").ToString, DT1.Rows(K)("Number").ToString, DT1.Rows(K)("Date").ToString)
                    ' The counter account is posted only when the line carries a non-zero
                    ' NumCodeD.
                    If Val(DT1.Rows(K)("NumCodeD").ToString) <> 0 Then Make_HR(Val(DT1.Rows(K)("E_Maden").ToString), Val(DT1.Rows(K)("E_SolM").ToString), DT1.Rows(K)("E_Money").ToString, False, DT1.Rows(K)("CodeD").ToString, DT1.Rows(K)("Number").ToString, DT1.Rows(K)("Date").ToString)
                    ' Lines linked to a document (NumDoc non-zero) also go to Ins_To_Pay, with
                    ' False on the debit side and True on the credit side.
                    If Val(DT1.Rows(K)("NumDoc").ToString) <> 0 Then Ins_To_Pay(Val(DT1.Rows(K)("E_Maden").ToString), Val(DT1.Rows(K)("Type").ToString), Val(DT1.Rows(K)("NumDoc").ToString), False, Val(DT1.Rows(K)("E_SolM").ToString), Val(DT1.Rows(K)("Number").ToString), DT1.Rows(K)("E_Date").ToString, DT1.Rows(K)("E_Code").ToString, DT1.Rows(K)("Name").ToString, Val(DT1.Rows(K)("NumCode").ToString))
                ElseIf Val(DT1.Rows(K)("E_Daen").ToString) <> 0 Then
                    Make_HR(Val(DT1.Rows(K)("E_Daen").ToString), Val(DT1.Rows(K)("E_SolM").ToString), DT1.Rows(K)("E_Money").ToString, False, DT1.Rows(K)("E_Code").ToString, DT1.Rows(K)("Number").ToString, DT1.Rows(K)("Date").ToString)
                    If Val(DT1.Rows(K)("NumCodeD").ToString) <> 0 Then Make_HR(Val(DT1.Rows(K)("E_Daen").ToString), Val(DT1.Rows(K)("E_SolM").ToString), DT1.Rows(K)("E_Money").ToString, True, DT1.Rows(K)("CodeD").ToString, DT1.Rows(K)("Number").ToString, DT1.Rows(K)("Date").ToString)
                    If Val(DT1.Rows(K)("NumDoc").ToString) <> 0 Then Ins_To_Pay(Val(DT1.Rows(K)("E_Daen").ToString), Val(DT1.Rows(K)("Type").ToString), Val(DT1.Rows(K)("NumDoc").ToString), True, Val(DT1.Rows(K)("E_SolM").ToString), Val(DT1.Rows(K)("Number").ToString), DT1.Rows(K)("E_Date").ToString, DT1.Rows(K)("E_Code").ToString, DT1.Rows(K)("Name").ToString, Val(DT1.Rows(K)("NumCode").ToString))
                End If
                Bar1.Value = K + 1
                Application.DoEvents()
            Next
            DT1.Clear()
        End If
        If Check4.Checked Then
            Label1.Text = "Arrangement Products && Invoices Balance ..."
            ' This must run before the next update. It picks rows by Rased1 and Rased2 being
            ' non-zero, and the next statement sets both to zero, which would leave this one
            ' matching nothing.
            Data_UpDate("Stock_A", "[Pur01] = 0, [Pur02] = 0, [Pur03] = 0, [Pur04] = 0, [Pur05] = 0, [Pur11] = 0, [Pur12] = 0, [Pur13] = 0, [Pur14] = 0, [Pur15] = 0, [LSale1] = 0, [OSale1] = 0, [WSale1] = 0, [ASale1] = 0, [LSale2] = 0, [OSale2] = 0, [WSale2] = 0, [ASale2] = 0", " Where Rased1 <> 0 Or Rased2 <> 0")
            Data_UpDate("Stock_A", "FNum1 = 0, FNum2 = 0, NumIn1 = 0, NumIn2 = 0, NumOut1 = 0, NumOut2 = 0, NumNow1 = 0, NumNow2 = 0, UFNum1 = 0, UFNum2 = 0, UNumIn1 = 0, UNumIn2 = 0, UNumOut1 = 0, UNumOut2 = 0, UNumNow1 = 0, UNumNow2 = 0, Rased1 = 0, Rased2 = 0, SolRet = 0", "")
            ' Every row of Stock_B is deleted. The replay below writes the item balances again.
            Data_Delete("Stock_B", "")
            Data_UpDate("Stock_F", "SolRet = 0", "")
            Data_UpDate("Stock_G", "SolRet = 0", "")
            If DatabaseType = DBType.SqlServer Then
                ' Invoices with CodeInv 4 and rows with the fixed NoInv value are left out.
                ' Ordering by date, number and line keeps each invoice's lines next to each other;
                ' the number tracking and the transfer pairing below depend on that.
                GSQLCmd = New SqlClient.SqlCommand("SELECT * From Stock_F_G WHERE [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع' Order By [Date], [Number], [Num]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
                DT2.Load(GDR)
                GDR.Close()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd = New OleDb.OleDbCommand("SELECT * From Stock_F_G WHERE [CodeInv] <> 4 And [NoInv] <> 'نموذج صنع' Order By [Date], [Number], [Num]", AccessConnection)
                AccessDR = AccessCmd.ExecuteReader
                DT2.Load(AccessDR)
                AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd = New MySql.Data.MySqlClient.MySqlCommand("SELECT * From Stock_F_G WHERE CodeInv <> 4 And NoInv <> 'نموذج صنع' Order By Date, Number, Num", MySQLConnection)
                MyDR = MySQLCmd.ExecuteReader
                DT2.Load(MyDR)
                MyDR.Close()
            End If
            Bar1.Maximum = DT2.Rows.Count
            ' Resetting Number makes the first purchase-type row with a non-zero number start a
            ' new SumRate.
            Number = 0
            For Y = 0 To DT2.Rows.Count - 1
                ' CodeInv values not listed in any case, such as 3, are passed over; only the
                ' progress bar advances for them.
                Select Case Val(DT2.Rows(Y)("CodeInv").ToString)
                    Case 0, 1, 2, 5, 8, 9 'فاتورة مشتريات صنف - فاتورة مشتريات رصيد أول المدة - فاتورة رصيد بدون - فاتورة مشترياتfix رصيد - فاتورة امانة مستلمة -  فاتورة مستلم صنف من انتاج
                        ' SumRate is reset only when the invoice number changes, so it adds up the
                        ' lines of one invoice only while those lines are consecutive.
                        If Number <> Val(DT2.Rows(Y)("Number").ToString) Then
                            Number = Val(DT2.Rows(Y)("Number").ToString)
                            SumRate = 0
                        End If
                        ' Lines with an empty TypeE go through the balance routines and have their
                        ' SolRet recorded. Other lines go through the gather routines, which take
                        ' no R and whose SolRet is not added to SumRate.
                        If DT2.Rows(Y)("TypeE").ToString = "" Then
                            ' R spreads the invoice's other charges less SolH over the line in
                            ' proportion to its total. Example: G_Total 200, SolOther 50, SolH 10
                            ' and Total 1000 give 200 × 40 / 1000 = 8, rounded to Users_Digits. A
                            ' zero Total gives 0 instead of dividing by zero.
                            If Val(DT2.Rows(Y)("Total").ToString) <> 0 Then R = Math.Round(Val(DT2.Rows(Y)("G_Total").ToString) * (Val(DT2.Rows(Y)("SolOther").ToString) - Val(DT2.Rows(Y)("SolH").ToString)) / Val(DT2.Rows(Y)("Total").ToString), Users_Digits) Else R = 0
                            ' Users_Check(11) chooses between two routine families. The second
                            ' family also takes Serial, and it takes Type as a number instead of
                            ' as text.
                            If Users_Check(11) = True Then
                                Add_Items_Balance(DT2.Rows(Y)("NoInv").ToString, DT2.Rows(Y)("Money").ToString, Val(DT2.Rows(Y)("SolM").ToString), R, DT2.Rows(Y)("Send").ToString, DT2.Rows(Y)("G_Code").ToString, DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, DT2.Rows(Y)("Type").ToString, Val(DT2.Rows(Y)("Qty").ToString), Val(DT2.Rows(Y)("UPrice").ToString), Val(DT2.Rows(Y)("G_Total").ToString), SolRet, Number, DT2.Rows(Y)("Date").ToString, DT2.Rows(Y)("Pay").ToString)
                            Else
                                Add_Items_Balance11(DT2.Rows(Y)("NoInv").ToString, DT2.Rows(Y)("Money").ToString, Val(DT2.Rows(Y)("SolM").ToString), R, DT2.Rows(Y)("Send").ToString, DT2.Rows(Y)("G_Code").ToString, DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, Val(DT2.Rows(Y)("Serial").ToString), Val(DT2.Rows(Y)("Type").ToString), Val(DT2.Rows(Y)("Qty").ToString), Val(DT2.Rows(Y)("UPrice").ToString), Val(DT2.Rows(Y)("G_Total").ToString), SolRet, Number, DT2.Rows(Y)("Date").ToString, DT2.Rows(Y)("Pay").ToString)
                            End If
                            ' The current SolRet is stored on the Stock_G line with the same
                            ' invoice number and line number.
                            Data_UpDate("Stock_G", "SolRet = " & Math.Round(SolRet, Users_Digits), " Where [TypeE] = '' And [Number] = " & Number & " And [Num] = " & Val(DT2.Rows(Y)("Num").ToString))
                            SumRate = Math.Round(SumRate + SolRet, Users_Digits)
                        Else
                            If Users_Check(11) = True Then
                                Add_Items_Gather(Number, DT2.Rows(Y)("NoInv").ToString, DT2.Rows(Y)("Money").ToString, Val(DT2.Rows(Y)("SolM").ToString), DT2.Rows(Y)("Send").ToString, Val(DT2.Rows(Y)("G_NumCode").ToString), DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, DT2.Rows(Y)("Type").ToString, Val(DT2.Rows(Y)("Qty").ToString), DT2.Rows(Y)("Gather").ToString, Val(DT2.Rows(Y)("UPrice").ToString), False, DT2.Rows(Y)("Date").ToString, DT2.Rows(Y)("Pay").ToString)
                            Else
                                Add_Items_Gather11(Number, DT2.Rows(Y)("NoInv").ToString, DT2.Rows(Y)("Money").ToString, Val(DT2.Rows(Y)("SolM").ToString), DT2.Rows(Y)("Send").ToString, Val(DT2.Rows(Y)("G_NumCode").ToString), DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, Val(DT2.Rows(Y)("Serial").ToString), Val(DT2.Rows(Y)("Type").ToString), Val(DT2.Rows(Y)("Qty").ToString), DT2.Rows(Y)("Gather").ToString, Val(DT2.Rows(Y)("UPrice").ToString), False, DT2.Rows(Y)("Date").ToString, DT2.Rows(Y)("Pay").ToString)
                            End If
                        End If
                        ' The invoice header is rewritten after every line with the running total,
                        ' so it holds the full sum once the invoice's last line is done. Example:
                        ' lines with SolRet 3.5 and 1.25 leave 3.5 and then 4.75.
                        Data_UpDate("Stock_F", "SolRet = " & Math.Round(SumRate, Users_Digits), " Where [Number] = " & Number)
                    Case 6 'فاتورة مرتجع شراءات
                        If DT2.Rows(Y)("TypeE").ToString = "" Then
                            ' For return invoices the share uses SolOther over SolNet, with no
                            ' SolH deduction. For example, 200 × 30 / 600 gives 10. A zero SolNet
                            ' gives 0.
                            If Val(DT2.Rows(Y)("SolNet").ToString) <> 0 Then R = Math.Round(Val(DT2.Rows(Y)("G_Total").ToString) * Val(DT2.Rows(Y)("SolOther").ToString) / Val(DT2.Rows(Y)("SolNet").ToString), Users_Digits) Else R = 0
                            If Users_Check(11) = True Then
                                Add_Balance_Items(Val(DT2.Rows(Y)("VAT").ToString), R, DT2.Rows(Y)("Send").ToString, DT2.Rows(Y)("G_Code").ToString, DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, DT2.Rows(Y)("Type").ToString, Val(DT2.Rows(Y)("Qty").ToString), Val(DT2.Rows(Y)("UPrice").ToString), Val(DT2.Rows(Y)("G_Total").ToString), DT2.Rows(Y)("Money").ToString, DT2.Rows(Y)("SolM").ToString, DT2.Rows(Y)("Number").ToString, DT2.Rows(Y)("Date").ToString, DT2.Rows(Y)("Pay").ToString)
                            Else
                                Add_Balance_Items11(Val(DT2.Rows(Y)("VAT").ToString), R, DT2.Rows(Y)("Send").ToString, DT2.Rows(Y)("G_Code").ToString, DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, Val(DT2.Rows(Y)("Serial").ToString), Val(DT2.Rows(Y)("Type").ToString), Val(DT2.Rows(Y)("Qty").ToString), Val(DT2.Rows(Y)("UPrice").ToString), Val(DT2.Rows(Y)("G_Total").ToString), DT2.Rows(Y)("Money").ToString, DT2.Rows(Y)("SolM").ToString, DT2.Rows(Y)("Number").ToString, DT2.Rows(Y)("Date").ToString, DT2.Rows(Y)("Pay").ToString)
                            End If
                        Else
                            If Users_Check(11) = True Then
                                Add_Gather_Items(Val(DT2.Rows(Y)("Number").ToString), DT2.Rows(Y)("Send").ToString, Val(DT2.Rows(Y)("G_NumCode").ToString), DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, DT2.Rows(Y)("Type").ToString, Val(DT2.Rows(Y)("Qty").ToString), DT2.Rows(Y)("Gather").ToString, Val(DT2.Rows(Y)("UPrice").ToString), False, DT2.Rows(Y)("Money").ToString, DT2.Rows(Y)("SolM").ToString, DT2.Rows(Y)("Date").ToString, DT2.Rows(Y)("Pay").ToString)
                            Else
                                Add_Gather_Items11(Val(DT2.Rows(Y)("Number").ToString), DT2.Rows(Y)("Send").ToString, Val(DT2.Rows(Y)("G_NumCode").ToString), DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, Val(DT2.Rows(Y)("Serial").ToString), Val(DT2.Rows(Y)("Type").ToString), Val(DT2.Rows(Y)("Qty").ToString), DT2.Rows(Y)("Gather").ToString, Val(DT2.Rows(Y)("UPrice").ToString), False, DT2.Rows(Y)("Money").ToString, DT2.Rows(Y)("SolM").ToString, DT2.Rows(Y)("Date").ToString, DT2.Rows(Y)("Pay").ToString)
                            End If
                        End If
                    Case 7 'فاتورة نقل
                        If Users_Check(11) = True Then
                            ' A transfer is read as two consecutive rows: row Y gives the source
                            ' stock and row Y + 1 the destination stock.
                            Add_Moving_Items(DT2.Rows(Y)("Send").ToString, DT2.Rows(Y)("G_Code").ToString, DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y + 1)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, DT2.Rows(Y)("Type").ToString, Val(DT2.Rows(Y)("Qty").ToString), DT2.Rows(Y)("Pay").ToString)
                        Else
                            Add_Moving_Items11(DT2.Rows(Y)("Send").ToString, DT2.Rows(Y)("G_Code").ToString, DT2.Rows(Y)("Stock").ToString, DT2.Rows(Y + 1)("Stock").ToString, DT2.Rows(Y)("Mensure").ToString, DT2.Rows(Y)("Color").ToString, Val(DT2.Rows(Y)("Serial").ToString), Val(DT2.Rows(Y)("Qty").ToString), DT2.Rows(Y)("Pay").ToString)
                        End If
                        ' Moving Y forward here, together with the loop's own step, uses up both
                        ' rows of the pair. The bar then jumps by two.
                        Y += 1
                End Select
                Bar1.Value = Y + 1
                Application.DoEvents()
            Next
            DT2.Clear()
        End If
        ' The success path restores the cursor, closes the connection and re-enables the controls
        ' before closing the form.
        Cursor = Cursors.Default
        Close_Net()
        Check1.Enabled = True
        Check2.Enabled = True
        Check3.Enabled = True
        Check4.Enabled = True
        CmdOk.Enabled = True
        CmdCancel.Enabled = True
        Close()
        Exit Sub
ErrHandler:
        ' The message is read before the cleanup, so later calls cannot replace it and the text
        ' shown is the one from the statement that stopped the run.
        Dim ErrText As String = Err.Description
        ' The tables are emptied because Load appends rows; a retry after the message would
        ' otherwise replay rows left from the failed run.
        DS.Clear()
        DT1.Clear()
        DT2.Clear()
        Cursor = Cursors.Default
        Close_Net()
        Check1.Enabled = True
        Check2.Enabled = True
        Check3.Enabled = True
        Check4.Enabled = True
        CmdOk.Enabled = True
        CmdCancel.Enabled = True
        MessageBox.Show(ErrText)
    End Sub
    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ' Closes without running any pass.
        Close()
    End Sub
    Private Sub FrmStrE_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each time the form opens, the progress bar starts from zero.
        Bar1.Value = 0
    End Sub
End Class
