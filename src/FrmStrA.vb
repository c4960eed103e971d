''' <summary>
''' Rebuilds derived data from the account and stock tables on demand: CmdOk_Click runs up to four
''' optional passes, one per checked box, always in the same order. The first two copy each
''' account's or item's Number into the numeric columns paired with its Code in related tables. The
''' last two zero stored balances, then replay journal rows and invoice lines in date order through
''' shared routines such as Make_HR, Ins_To_Pay and the Add_* family. DS, DT1 and DT2 hold each
''' pass's source rows, and the fields Number, R, SumRate and SolRet carry running values between
''' steps of the fourth pass. Open_Net is called first, and Close_Net is called on both the success
''' and error paths.
''' </summary>
Public Class FrmStrA
    ''' <summary>
    ''' Holds the source table of the first two passes; it is cleared after each pass and in the
    ''' error handler so the next load starts empty.
    ''' </summary>
    Dim DS As New DataSet
    Dim DT1 As New DataTable
    Dim DT2 As New DataTable
    Dim DT3 As New DataTable
    ''' <summary>
    ''' Invoice number of the current group of lines in the fourth pass; SumRate restarts whenever
    ''' it changes.
    ''' </summary>
    Dim Number As Integer = 0
    ''' <summary>
    ''' Scratch values of the fourth pass: R holds a line's share of invoice extras, SolRet is
    ''' passed to the balance routines and then written to Stock_G, and SumRate accumulates SolRet
    ''' per invoice.
    ''' </summary>
    Dim Rased1, Rased2, R, SumRate, SolRet As Double

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        ' Any failing statement stops the remaining steps. The error is shown, the controls are
        ' re-enabled and the form stays open.
        On Error GoTo ErrHandler
        Cursor = Cursors.WaitCursor
        Call Open_Net()
        ' Inputs stay disabled while the passes run because Application.DoEvents in each loop lets
        ' click events through, and a second run or a change of options must not start midway.
        CmdOk.Enabled = False
        CmdCancel.Enabled = False
        Check1.Enabled = False
        Check2.Enabled = False
        Check3.Enabled = False
        Check4.Enabled = False
        If Check1.Checked = True Then
            Label1.Text = "ترتيب أرقام الزبائن والموردين ..."
            ' Every ACC_A row drives its own full set of updates, so this pass issues one round of
            ' UPDATE statements per account.
            Call Read_To_DataSet("SELECT * FROM [ACC_A]", "ACC_A", DS)
            Bar1.Maximum = DS.Tables("ACC_A").Rows.Count
            For I = 0 To DS.Tables("ACC_A").Rows.Count - 1
                ' Doubling single quotes lets the code sit inside the quoted SQL literals below;
                ' for example A'1 becomes A''1.
                tCode = DS.Tables("ACC_A").Rows(I)("Code").ToString.Replace("'", "''")
                T_NumRec = DS.Tables("ACC_A").Rows(I)("Number").ToString
                ' Each UPDATE sets the numeric column paired with a code column wherever this code
                ' appears. Constants has fourteen such pairs and ACC_K, ACC_S and Emp_B have
                ' several, so each of these tables is updated once per pair.
                Call Data_UpDate("ACC_D", "[NumCodeD] = " & T_NumRec, " Where [CodeD] = '" & tCode & "'")
                Call Data_UpDate("ACC_E", "[NumCode] = " & T_NumRec, " Where [Code] = '" & tCode & "'")
                Call Data_UpDate("ACC_K", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & tCode & "'")
                Call Data_UpDate("ACC_K", "[NumCode2] = " & T_NumRec, " Where [Code2] = '" & tCode & "'")
                Call Data_UpDate("ACC_K", "[NumCode3] = " & T_NumRec, " Where [Code3] = '" & tCode & "'")
                Call Data_UpDate("ACC_S", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & tCode & "'")
                Call Data_UpDate("ACC_S", "[NumCode2] = " & T_NumRec, " Where [Code2] = '" & tCode & "'")
                Call Data_UpDate("Emp_B", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & tCode & "'")
                Call Data_UpDate("Emp_B", "[NumCode2] = " & T_NumRec, " Where [Code2] = '" & tCode & "'")
                Call Data_UpDate("Emp_B", "[NumCode3] = " & T_NumRec, " Where [Code3] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode1] = " & T_NumRec, " Where [Code1] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode2] = " & T_NumRec, " Where [Code2] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode3] = " & T_NumRec, " Where [Code3] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode4] = " & T_NumRec, " Where [Code4] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode5] = " & T_NumRec, " Where [Code5] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode6] = " & T_NumRec, " Where [Code6] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode7] = " & T_NumRec, " Where [Code7] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode8] = " & T_NumRec, " Where [Code8] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode9] = " & T_NumRec, " Where [Code9] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode10] = " & T_NumRec, " Where [Code10] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode11] = " & T_NumRec, " Where [Code11] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode12] = " & T_NumRec, " Where [Code12] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode13] = " & T_NumRec, " Where [Code13] = '" & tCode & "'")
                Call Data_UpDate("Constants", "[NumCode14] = " & T_NumRec, " Where [Code14] = '" & tCode & "'")
                Call Data_UpDate("Stock_F", "[NumCode] = " & T_NumRec, " Where [Code] = '" & tCode & "'")
                Call Data_UpDate("Stock_J", "[NumCode] = " & T_NumRec, " Where [Code] = '" & tCode & "'")
                Call Data_UpDate("Stock_L", "[NumCode] = " & T_NumRec, " Where [Code] = '" & tCode & "'")
                ' Rows are counted from zero, so Value reaches Bar1.Maximum on the last row.
                Bar1.Value = I + 1
                Application.DoEvents()
            Next
            DS.Clear()
        End If
        If Check2.Checked = True Then
            Label1.Text = "ترتيب أرقام المواد والمجموعات ..."
            Call Read_To_DataSet("SELECT * FROM [Stock_A]", "Stock_A", DS)
            Bar1.Maximum = DS.Tables("Stock_A").Rows.Count
            For I = 0 To DS.Tables("Stock_A").Rows.Count - 1
                tCode = DS.Tables("Stock_A").Rows(I)("Code").ToString.Replace("'", "''")
                T_NumRec = DS.Tables("Stock_A").Rows(I)("Number").ToString
                ' Stock_A is updated in place: its rows whose CodeG equals this item's Code take
                ' the item's Number as NumG.
                Call Data_UpDate("Stock_A", "[NumG] = " & T_NumRec, " Where [CodeG] = '" & tCode & "'")
                ' Stock_C rows whose NumCode is 0 are left untouched; the others also take the
                ' current NameA as Name.
                Call Data_UpDate("Stock_C", "[NumCode] = " & T_NumRec & ", [Name] = '" & DS.Tables("Stock_A").Rows(I)("NameA").ToString.Replace("'", "''") & "'", " Where [Code] = '" & tCode & "' And [NumCode] <> 0")
                ' Stock_G rows with SGroup '*' keep their values; the others take this item's
                ' Number, SGroup and NameA.
                Call Data_UpDate("Stock_G", "[NumCode] = " & T_NumRec & ", [SGroup] = '" & DS.Tables("Stock_A").Rows(I)("SGroup").ToString.Replace("'", "''") & "', [Name] = '" & DS.Tables("Stock_A").Rows(I)("NameA").ToString.Replace("'", "''") & "'", " Where [Code] = '" & tCode & "' And [SGroup] <> '*'")
                Bar1.Value = I + 1
                Application.DoEvents()
            Next
            DS.Clear()
        End If
        If Check3.Checked = True Then
            Label1.Text = "ترتيب أرصدة الزبائن والموردين ..."
            ' Order matters: SolPay is zeroed everywhere before the CodeInv 8 invoices are set, so
            ' other invoice types, and PayE values other than Cash or Credit, end with SolPay 0.
            Call Data_UpDate("ACC_K", "[SolPay] = 0", "")
            Call Data_UpDate("Stock_F", "[SolPay] = 0", "")
            ' For CodeInv 8, Cash invoices get Payment equal to SolD while Credit invoices get
            ' Payment 0; both set SolPay to SolD.
            Call Data_UpDate("Stock_F", "[Payment] = [SolD], [SolPay] = [SolD]", " Where [CodeInv] = 8 And [PayE] = 'Cash'")
            Call Data_UpDate("Stock_F", "[Payment] = 0, [SolPay] = [SolD]", " Where [CodeInv] = 8 And [PayE] = 'Credit'")
            Call Data_UpDate("Stock_L", "[SolD] = 0", "")
            ' All ACC_A balance columns are reset so that the replay below builds them up from
            ' zero.
            Call Data_UpDate("ACC_A", "[Rased] = 0, [SRased] = '', [SRasedE] = '', [Maden] = 0, [Daen] = 0, [Bak] = 0", "")
            ' The three branches run the same query. Only the MySQL text drops the square-bracket
            ' identifiers, which MySQL does not accept. The whole result is loaded into DT1 and
            ' the reader is closed before the loop starts.
            If DatabaseType = DBType.SqlServer Then
                ' Ordering by Date, Number, Num makes the replay follow entries chronologically,
                ' then by entry and line.
                GSQLCmd = New SqlClient.SqlCommand("SELECT * From ACC_D_E WHERE [SSend] = 'مرحل' Order By [Date], [Number], [Num]", GSQLConnection)
                GDR = GSQLCmd.ExecuteReader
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
            For I = 0 To DT1.Rows.Count - 1
                ' Rows with a nonzero E_Maden take this branch even if E_Daen is also set. Rows
                ' where both are 0 call nothing.
                If Val(DT1.Rows(I)("E_Maden").ToString) <> 0 Then
                    ' The row's own account E_Code gets the amount with True. When NumCodeD is
                    ' nonzero, CodeD gets it with False. The E_Daen branch below passes the same
                    ' flags swapped.
                    Call Make_HR(Val(DT1.Rows(I)("E_Maden").ToString), Val(DT1.Rows(I)("E_SolM").ToString), DT1.Rows(I)("E_Money").ToString, True, DT1.Rows(I)("E_Code").ToString, DT1.Rows(I)("Number").ToString, DT1.Rows(I)("Date").ToString)
                    If Val(DT1.Rows(I)("NumCodeD").ToString) <> 0 Then
                        Call Make_HR(Val(DT1.Rows(I)("E_Maden").ToString), Val(DT1.Rows(I)("E_SolM").ToString), DT1.Rows(I)("E_Money").ToString, False, DT1.Rows(I)("CodeD").ToString, DT1.Rows(I)("Number").ToString, DT1.Rows(I)("Date").ToString)
                    End If
                    ' Rows linked to a document (nonzero NumDoc) also go to Ins_To_Pay, with False
                    ' here and True in the E_Daen branch.
                    If Val(DT1.Rows(I)("NumDoc").ToString) <> 0 Then
                        Call Ins_To_Pay(Val(DT1.Rows(I)("E_Maden").ToString), Val(DT1.Rows(I)("Type").ToString), Val(DT1.Rows(I)("NumDoc").ToString), False, Val(DT1.Rows(I)("E_SolM").ToString), Val(DT1.Rows(I)("Number").ToString), DT1.Rows(I)("E_Date").ToString, DT1.Rows(I)("E_Code").ToString, DT1.Rows(I)("Name").ToString, Val(DT1.Rows(I)("NumCode").ToString))
                    End If
                Else
                    If Val(DT1.Rows(I)("E_Daen").ToString) <> 0 Then
                        Call Make_HR(Val(DT1.Rows(I)("E_Daen").ToString), Val(DT1.Rows(I)("E_SolM").ToString), DT1.Rows(I)("E_Money").ToString, False, DT1.Rows(I)("E_Code").ToString, DT1.Rows(I)("Number").ToString, DT1.Rows(I)("Date").ToString)
                        If Val(DT1.Rows(I)("NumCodeD").ToString) <> 0 Then
                            Call Make_HR(Val(DT1.Rows(I)("E_Daen").ToString), Val(DT1.Rows(I)("E_SolM").ToString), DT1.Rows(I)("E_Money").ToString, True, DT1.Rows(I)("CodeD").ToString, DT1.Rows(I)("Number").ToString, DT1.Rows(I)("Date").ToString)
                        End If
                        If Val(DT1.Rows(I)("NumDoc").ToString) <> 0 Then
                            Call Ins_To_Pay(Val(DT1.Rows(I)("E_Daen").ToString), Val(DT1.Rows(I)("Type").ToString), Val(DT1.Rows(I)("NumDoc").ToString), True, Val(DT1.Rows(I)("E_SolM").ToString), Val(DT1.Rows(I)("Number").ToString), DT1.Rows(I)("E_Date").ToString, DT1.Rows(I)("E_Code").ToString, DT1.Rows(I)("Name").ToString, Val(DT1.Rows(I)("NumCode").ToString))
                        End If
                    End If
                End If
                Bar1.Value = I + 1
                Application.DoEvents()
            Next
            DT1.Clear()
        End If
        If Check4.Checked = True Then
            Label1.Text = "ترتيب أرصدة المواد والفواتير ..."
            ' This must run before the next statement. It filters on Rased1 and Rased2, which the
            ' next statement sets to 0, so in the other order it would match no rows.
            Call Data_UpDate("Stock_A", "[Pur01] = 0, [Pur02] = 0, [Pur03] = 0, [Pur04] = 0, [Pur05] = 0, [Pur11] = 0, [Pur12] = 0, [Pur13] = 0, [Pur14] = 0, [Pur15] = 0, [LSale1] = 0, [OSale1] = 0, [WSale1] = 0, [ASale1] = 0, [LSale2] = 0, [OSale2] = 0, [WSale2] = 0, [ASale2] = 0", " Where Rased1 <> 0 Or Rased2 <> 0")
            Call Data_UpDate("Stock_A", "FNum1 = 0, FNum2 = 0, NumIn1 = 0, NumIn2 = 0, NumOut1 = 0, NumOut2 = 0, NumNow1 = 0, NumNow2 = 0, UFNum1 = 0, UFNum2 = 0, UNumIn1 = 0, UNumIn2 = 0, UNumOut1 = 0, UNumOut2 = 0, UNumNow1 = 0, UNumNow2 = 0, Rased1 = 0, Rased2 = 0, SolRet = 0", "")
            ' Stock_B is emptied entirely rather than reset column by column.
            Call Data_Delete("Stock_B", "")
            Call Data_UpDate("Stock_F", "SolRet = 0", "")
            Call Data_UpDate("Stock_G", "SolRet = 0", "")
            If DatabaseType = DBType.SqlServer Then
                ' CodeInv 4 rows and rows whose NoInv equals the fixed literal are left out of the
                ' replay. Ordering by Date, Number, Num keeps an invoice's lines consecutive when
                ' they share a date.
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
            ' Number is reset so the first invoice line starts a new group, unless that invoice's
            ' Number is itself 0.
            Number = 0
            For J = 0 To DT2.Rows.Count - 1
                ' Codes 0, 1, 2, 5, 8 and 9 share one path, and 6 and 7 each have their own. Any
                ' other code only advances the progress bar.
                Select Case Val(DT2.Rows(J)("CodeInv").ToString)
                    Case 0, 1, 2, 5, 8, 9
                        ' SumRate restarts at each new invoice number. It relies on an invoice's
                        ' lines arriving one after another, which the query's order gives.
                        If Number <> Val(DT2.Rows(J)("Number").ToString) Then
                            Number = Val(DT2.Rows(J)("Number").ToString)
                            SumRate = 0
                        End If
                        ' An empty TypeE marks a plain line that gets a cost share R. Other lines
                        ' go to the gather routines without one.
                        If DT2.Rows(J)("TypeE").ToString = "" Then
                            If Val(DT2.Rows(J)("Total").ToString) <> 0 Then
                                ' R spreads the invoice's SolOther minus SolH over its lines in
                                ' proportion to G_Total. For example, G_Total 200, SolOther 30,
                                ' SolH 10 and Total 1000 give 200 × 20 / 1000 = 4. A zero Total
                                ' yields 0 instead of a division.
                                R = Math.Round(Val(DT2.Rows(J)("G_Total").ToString) * (Val(DT2.Rows(J)("SolOther").ToString) - Val(DT2.Rows(J)("SolH").ToString)) / Val(DT2.Rows(J)("Total").ToString), Users_Digits)
                            Else
                                R = 0
                            End If
                            ' Users_Check(11) selects between each pair of routines. The 11
                            ' variants also take Serial, and receive Type as a number rather than
                            ' as text.
                            If Users_Check(11) = True Then
                                Call Add_Items_Balance(DT2.Rows(J)("NoInv").ToString, DT2.Rows(J)("Money").ToString, Val(DT2.Rows(J)("SolM").ToString), R, DT2.Rows(J)("Send").ToString, DT2.Rows(J)("G_Code").ToString, DT2.Rows(J)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, DT2.Rows(J)("Type").ToString, Val(DT2.Rows(J)("Qty").ToString), Val(DT2.Rows(J)("UPrice").ToString), Val(DT2.Rows(J)("G_Total").ToString), SolRet, Number, DT2.Rows(J)("Date").ToString, DT2.Rows(J)("Pay").ToString)
                            Else
                                Call Add_Items_Balance11(DT2.Rows(J)("NoInv").ToString, DT2.Rows(J)("Money").ToString, Val(DT2.Rows(J)("SolM").ToString), R, DT2.Rows(J)("Send").ToString, DT2.Rows(J)("G_Code").ToString, DT2.Rows(J)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, Val(DT2.Rows(J)("Serial").ToString), Val(DT2.Rows(J)("Type").ToString), Val(DT2.Rows(J)("Qty").ToString), Val(DT2.Rows(J)("UPrice").ToString), Val(DT2.Rows(J)("G_Total").ToString), SolRet, Number, DT2.Rows(J)("Date").ToString, DT2.Rows(J)("Pay").ToString)
                            End If
                            ' Only the matching plain Stock_G line, with empty TypeE and the same
                            ' Number and Num, gets the SolRet value held after the call.
                            Call Data_UpDate("Stock_G", "SolRet = " & Math.Round(SolRet, Users_Digits), " Where [TypeE] = '' And [Number] = " & Number & " And [Num] = " & Val(DT2.Rows(J)("Num").ToString))
                            SumRate = Math.Round(SumRate + SolRet, Users_Digits)
                        Else
                            If Users_Check(11) = True Then
                                Call Add_Items_Gather(Number, DT2.Rows(J)("NoInv").ToString, DT2.Rows(J)("Money").ToString, Val(DT2.Rows(J)("SolM").ToString), DT2.Rows(J)("Send").ToString, Val(DT2.Rows(J)("G_NumCode").ToString), DT2.Rows(J)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, DT2.Rows(J)("Type").ToString, Val(DT2.Rows(J)("Qty").ToString), DT2.Rows(J)("Gather").ToString, Val(DT2.Rows(J)("UPrice").ToString), False, DT2.Rows(J)("Date").ToString, DT2.Rows(J)("Pay").ToString)
                            Else
                                Call Add_Items_Gather11(Number, DT2.Rows(J)("NoInv").ToString, DT2.Rows(J)("Money").ToString, Val(DT2.Rows(J)("SolM").ToString), DT2.Rows(J)("Send").ToString, Val(DT2.Rows(J)("G_NumCode").ToString), DT2.Rows(J)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, Val(DT2.Rows(J)("Serial").ToString), Val(DT2.Rows(J)("Type").ToString), Val(DT2.Rows(J)("Qty").ToString), DT2.Rows(J)("Gather").ToString, Val(DT2.Rows(J)("UPrice").ToString), False, DT2.Rows(J)("Date").ToString, DT2.Rows(J)("Pay").ToString)
                            End If
                        End If
                        ' Stock_F is rewritten after every line with the running SumRate, so after
                        ' the invoice's last line it holds the total. For example, plain lines
                        ' with SolRet 4 and 6 leave 4, then 10. Gather lines rewrite it without
                        ' changing the sum.
                        Call Data_UpDate("Stock_F", "SolRet = " & Math.Round(SumRate, Users_Digits), " Where [Number] = " & Number)
                    Case 6
                        If DT2.Rows(J)("TypeE").ToString = "" Then
                            If Val(DT2.Rows(J)("SolNet").ToString) <> 0 Then
                                ' Case 6 uses SolNet as the base and has no SolH term: G_Total
                                ' 200, SolOther 30 and SolNet 600 give 200 × 30 / 600 = 10. These
                                ' lines leave Number and SumRate unchanged.
                                R = Math.Round(Val(DT2.Rows(J)("G_Total").ToString) * Val(DT2.Rows(J)("SolOther").ToString) / Val(DT2.Rows(J)("SolNet").ToString), Users_Digits)
                            Else
                                R = 0
                            End If
                            If Users_Check(11) = True Then
                                Call Add_Balance_Items(Val(DT2.Rows(J)("VAT").ToString), R, DT2.Rows(J)("Send").ToString, DT2.Rows(J)("G_Code").ToString, DT2.Rows(J)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, DT2.Rows(J)("Type").ToString, Val(DT2.Rows(J)("Qty").ToString), Val(DT2.Rows(J)("UPrice").ToString), Val(DT2.Rows(J)("G_Total").ToString), DT2.Rows(J)("Money").ToString, DT2.Rows(J)("SolM").ToString, DT2.Rows(J)("Number").ToString, DT2.Rows(J)("Date").ToString, DT2.Rows(J)("Pay").ToString)
                            Else
                                Call Add_Balance_Items11(Val(DT2.Rows(J)("VAT").ToString), R, DT2.Rows(J)("Send").ToString, DT2.Rows(J)("G_Code").ToString, DT2.Rows(J)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, Val(DT2.Rows(J)("Serial").ToString), Val(DT2.Rows(J)("Type").ToString), Val(DT2.Rows(J)("Qty").ToString), Val(DT2.Rows(J)("UPrice").ToString), Val(DT2.Rows(J)("G_Total").ToString), DT2.Rows(J)("Money").ToString, DT2.Rows(J)("SolM").ToString, DT2.Rows(J)("Number").ToString, DT2.Rows(J)("Date").ToString, DT2.Rows(J)("Pay").ToString)
                            End If
                        Else
                            If Users_Check(11) = True Then
                                Call Add_Gather_Items(Val(DT2.Rows(J)("Number").ToString), DT2.Rows(J)("Send").ToString, Val(DT2.Rows(J)("G_NumCode").ToString), DT2.Rows(J)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, DT2.Rows(J)("Type").ToString, Val(DT2.Rows(J)("Qty").ToString), DT2.Rows(J)("Gather").ToString, Val(DT2.Rows(J)("UPrice").ToString), False, DT2.Rows(J)("Money").ToString, DT2.Rows(J)("SolM").ToString, DT2.Rows(J)("Date").ToString, DT2.Rows(J)("Pay").ToString)
                            Else
                                Call Add_Gather_Items11(Val(DT2.Rows(J)("Number").ToString), DT2.Rows(J)("Send").ToString, Val(DT2.Rows(J)("G_NumCode").ToString), DT2.Rows(J)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, Val(DT2.Rows(J)("Serial").ToString), Val(DT2.Rows(J)("Type").ToString), Val(DT2.Rows(J)("Qty").ToString), DT2.Rows(J)("Gather").ToString, Val(DT2.Rows(J)("UPrice").ToString), False, DT2.Rows(J)("Money").ToString, DT2.Rows(J)("SolM").ToString, DT2.Rows(J)("Date").ToString, DT2.Rows(J)("Pay").ToString)
                            End If
                        End If
                    Case 7
                        If Users_Check(11) = True Then
                            ' A CodeInv 7 row is handled together with the row after it. That
                            ' row's Stock is passed as the second store, and the J = J + 1 below
                            ' skips it so it is not processed on its own. Such rows are expected
                            ' to come in consecutive pairs.
                            Call Add_Moving_Items(DT2.Rows(J)("Send").ToString, DT2.Rows(J)("G_Code").ToString, DT2.Rows(J)("Stock").ToString, DT2.Rows(J + 1)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, DT2.Rows(J)("Type").ToString, Val(DT2.Rows(J)("Qty").ToString), DT2.Rows(J)("Pay").ToString)
                        Else
                            Call Add_Moving_Items11(DT2.Rows(J)("Send").ToString, DT2.Rows(J)("G_Code").ToString, DT2.Rows(J)("Stock").ToString, DT2.Rows(J + 1)("Stock").ToString, DT2.Rows(J)("Mensure").ToString, DT2.Rows(J)("Color").ToString, Val(DT2.Rows(J)("Serial").ToString), Val(DT2.Rows(J)("Qty").ToString), DT2.Rows(J)("Pay").ToString)
                        End If
                        J = J + 1
                End Select
                ' After a pair, J already points at the second row, so the bar still ends at
                ' Bar1.Maximum.
                Bar1.Value = J + 1
                Application.DoEvents()
            Next
            DT2.Clear()
        End If
        ' Controls are re-enabled before the form closes.
        Cursor = Cursors.Default
        ' Close_Net is called here and again in the handler, so it runs whichever way the passes
        ' end.
        Call Close_Net()
        Check1.Enabled = True
        Check2.Enabled = True
        Check3.Enabled = True
        Check4.Enabled = True
        CmdOk.Enabled = True
        CmdCancel.Enabled = True
        ' The form closes only after every checked pass has finished.
        Me.Close()
        Exit Sub
ErrHandler:
        Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' Leftover rows are cleared so that a retry from the still-open form starts from empty
        ' tables, because DataTable.Load adds to the rows already present.
        DS.Clear()
        DT1.Clear()
        DT2.Clear()
        Call Close_Net()
        Check1.Enabled = True
        Check2.Enabled = True
        Check3.Enabled = True
        Check4.Enabled = True
        CmdOk.Enabled = True
        CmdCancel.Enabled = True
    End Sub

    Private Sub CmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCancel.Click
        ' Closes the form without running any pass.
        Me.Close()
    End Sub

    Private Sub FrmStrA_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The bar starts empty each time the form loads; each pass then sets its own Maximum.
        Bar1.Value = 0
    End Sub
End Class
