' Edits one voucher that records money received from, or paid to, a customer account against one
' of that account's invoices. FrmQNE2_Load fills the currency lists and calls Fill_Card, which
' loads the voucher from ACC_D_E or prepares a new number. Typing a code into SCode looks the
' account up in ACC_A, and Read_SNumDoc then lists its invoices. Saving runs S_Save (checks,
' duplicate-number test in Is_Older, posting choice), then SS_Save (undo old posting, rewrite
' ACC_D and ACC_E, post again), then Garsarex (button rights). The fields DS, NoInv, NumRec,
' NumCode, CodeD, NameD, Send and Audit carry state between these steps.
Imports ADODB
Public Class FrmQNE2
    ''' <summary>
    ''' Kind of voucher. It starts as the receipt value, is replaced from the loaded row, and
    ''' SS_Save writes only when it equals the receipt value (paired with 'Receipt Voucher') or the
    ''' payment value (paired with 'Payment Voucher').
    ''' </summary>
    Dim NoInv As String = "إيصال قبض"
    Dim DS As New DataSet
    ''' <summary>
    ''' Counter-account code and name. Fill_Card loads them from the row, and SS_Save replaces them
    ''' from the user's cash, bank or cheque account according to SNumInv.
    ''' </summary>
    Dim CodeD As String, NameD As String
    ''' <summary>
    ''' Ok carries the result of Is_Older and S_Save, and CmdExit_Click reads it. Send marks the
    ''' voucher as posted to balances. Audit comes from the row and is read by Garsarex.
    ''' </summary>
    Dim Ok As Boolean, Send As Boolean, Audit As Boolean
    ''' <summary>
    ''' NumRec is the ACC_D key of the voucher, 0 until first saved. NumCode is the ACC_A Number of
    ''' the customer, 0 when none is found. i serves both as a loop counter and as a message-box
    ''' result. Mos comes from the customer row and gates the right-click menu.
    ''' </summary>
    Dim NumRec As Integer, NumCode As Integer, NumB As Integer, i As Integer, Mos As Integer
    ''' <summary>
    ''' These lists and combos are never placed on the form. They stay index-aligned with SMoney and
    ''' SNumDoc, so one selected index picks matching values from each.
    ''' </summary>
    Dim LRMoney As New ListBox, LSolM As New ListBox
    Dim NumDoc As New ComboBox, LDateI As New ComboBox, LSolNet As New ComboBox
    Dim LNoInv As New ComboBox, LSalesMan As New ComboBox, LMoney As New ComboBox

    ''' <summary>
    ''' Makes a value usable inside a single-quoted SQL literal by doubling each quote, so O'Neil
    ''' becomes O''Neil. Under MySQL, backslashes are doubled as well so they are read literally.
    ''' Nothing gives an empty string.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        If DatabaseType = DBType.MySQL Then Value = Value.Replace("\", "\\")
        Return Value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Fills SNumDoc with the invoice numbers of the current customer from Stock_F, limited to
    ''' CodeInv up to 2 or equal to 8. Each of the six hidden combos gets the matching column of the
    ''' same row at the same index.
    ''' </summary>
    Private Sub Read_SNumDoc()
        On Error Resume Next
        ' Clearing Items below would lose the text, so it is saved here and restored at the end.
        ' That way a voucher loaded by Fill_Card keeps its invoice number when SCode changes.
        Dim Temp As String = SNumDoc.Text
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Code] = '" & SqlText(SCode.Text) & "' And (CodeInv <= 2 Or CodeInv = 8)", "Stock_F", DS)
        SNumDoc.Items.Clear()
        NumDoc.Items.Clear()
        LDateI.Items.Clear()
        LSolNet.Items.Clear()
        LNoInv.Items.Clear()
        LSalesMan.Items.Clear()
        LMoney.Items.Clear()
        ' Sorting stays off because a sorted combo reorders its own items, which would break the
        ' index match between SNumDoc and the hidden combos.
        SNumDoc.Sorted = False
        NumDoc.Sorted = False
        LDateI.Sorted = False
        LSolNet.Sorted = False
        LNoInv.Sorted = False
        LSalesMan.Sorted = False
        LMoney.Sorted = False
        For i = 0 To DS.Tables("Stock_F").Rows.Count - 1
            LNoInv.Items.Add(DS.Tables("Stock_F").Rows(i).Item("NoInvE").ToString)
            NumDoc.Items.Add(DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
            SNumDoc.Items.Add(DS.Tables("Stock_F").Rows(i).Item("NumInv").ToString)
            LSolNet.Items.Add(DS.Tables("Stock_F").Rows(i).Item("SolNet").ToString)
            LSalesMan.Items.Add(DS.Tables("Stock_F").Rows(i).Item("SalesMan").ToString)
            LMoney.Items.Add(DS.Tables("Stock_F").Rows(i).Item("Money").ToString)
            LDateI.Items.Add(Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), "dd/MM/yyyy"))
        Next i
        ' Only the rows are cleared, so the shared DS does not add this customer's invoices to the
        ' next read.
        DS.Tables("Stock_F").Clear()
        SNumDoc.Text = Temp
    End Sub
    ''' <summary>
    ''' Loads voucher NumRec into the form. When MR is True the currency and customer fields are
    ''' first reset to the user's defaults. If no row exists, a new number is taken and the card is
    ''' treated as new. Garsarex runs last because it needs Audit and SDate.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        ' Errors are skipped, so a field that fails to load keeps the blank value set below
        ' instead of stopping the load.
        On Error Resume Next
        If MR = True Then
            SolM.Text = Users_SolM1
            NoInv = "إيصال قبض"
            NumCode = 0
            SCode.Text = "" : SName.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
        End If
        ' Everything is reset before the read, so when no row exists the card is left blank for a
        ' new voucher.
        SNumDoc.Items.Clear() : NumDoc.Items.Clear()
        LDateI.Items.Clear() : LSolNet.Items.Clear() : LNoInv.Items.Clear() : LSalesMan.Items.Clear() : LMoney.Items.Clear()
        Amount.Text = 0 : Send = False
        SNumDoc.Text = "" : NoInvI.Text = "" : DateI.Text = ""
        SolNet.Text = "" : SalesMan.Text = "" : MoneyI.Text = ""
        ' "Cash" is the default payment method, which SS_Save maps to the user's cash account.
        SDate.Value = Now.Date : SNumInv.Text = "Cash" : CodeD = ""
        Note.Text = "" : Notes.Text = "" : Customer.Text = ""
        NCustomer.Text = 0 : CCode.Value = Now.Date : NumB = 0
        Audit = False : SP.Checked = False : NameD = ""
        ' Err is cleared so that only a failure of this read ends the load. In that case the card
        ' stays blank and Garsarex is not run.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [ACC_D_E] Where [Number] = " & NumRec, "ACC_D_E", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_D_E").Rows.Count > 0 Then
            ' NumB, SP, Audit, Send and NumCode are filled from the column text through implicit
            ' conversion to Integer or Boolean.
            NumB = DS.Tables("ACC_D_E").Rows(0).Item("NumB").ToString
            NoInv = DS.Tables("ACC_D_E").Rows(0).Item("NoInv").ToString()
            CodeD = DS.Tables("ACC_D_E").Rows(0).Item("CodeD").ToString()
            NameD = DS.Tables("ACC_D_E").Rows(0).Item("NameD").ToString()
            SNumRec.Text = DS.Tables("ACC_D_E").Rows(0).Item("NumRec").ToString()
            SDate.Value = CDate(DS.Tables("ACC_D_E").Rows(0).Item("Date").ToString())
            SNumInv.Text = DS.Tables("ACC_D_E").Rows(0).Item("SNumInv").ToString()
            SMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("Money").ToString()
            RMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("RMoney").ToString()
            SolM.Text = DS.Tables("ACC_D_E").Rows(0).Item("SolM").ToString()
            ' The hidden lists get the stored symbol and rate too, so they agree with the visible
            ' boxes.
            LRMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("RMoney").ToString()
            LSolM.Text = DS.Tables("ACC_D_E").Rows(0).Item("SolM").ToString()
            Notes.Text = DS.Tables("ACC_D_E").Rows(0).Item("Note").ToString()
            Note.Text = DS.Tables("ACC_D_E").Rows(0).Item("E_Note").ToString()
            SP.Checked = DS.Tables("ACC_D_E").Rows(0).Item("SP").ToString()
            Audit = DS.Tables("ACC_D_E").Rows(0).Item("Audit").ToString
            Send = DS.Tables("ACC_D_E").Rows(0).Item("Send").ToString
            ' An empty cheque date falls back to the voucher date. Otherwise the text is first
            ' parsed exactly as dd/MM/yyyy with the invariant culture, the form SS_Save writes,
            ' and only other text goes through Convert.ToDateTime with the current culture.
            If DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString() = "" Then
                CCode.Value = CDate(DS.Tables("ACC_D_E").Rows(0).Item("Date").ToString())
            Else
                Dim CD As Date
                If Date.TryParseExact(DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString(), "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, CD) Then
                    CCode.Value = CD
                Else
                    CCode.Value = Convert.ToDateTime(DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString())
                End If
            End If
            Customer.Text = DS.Tables("ACC_D_E").Rows(0).Item("Customer").ToString
            NCustomer.Text = DS.Tables("ACC_D_E").Rows(0).Item("NCustomer").ToString
            NumCode = DS.Tables("ACC_D_E").Rows(0).Item("NumCode").ToString : SCode.Text = DS.Tables("ACC_D_E").Rows(0).Item("E_Code").ToString()
            SName.Text = DS.Tables("ACC_D_E").Rows(0).Item("Name").ToString()
            SNumDoc.Text = DS.Tables("ACC_D_E").Rows(0).Item("SNumDoc").ToString
            ' SS_Save always puts the amount on one side and 0 on the other, so the sum gives back
            ' the amount. For example, Maden 250 and Daen 0 give 250.
            Amount.Text = Val(DS.Tables("ACC_D_E").Rows(0).Item("Maden").ToString()) + Val(DS.Tables("ACC_D_E").Rows(0).Item("Daen").ToString())
            Me.Text = "Invoice Payment / " & DS.Tables("ACC_D_E").Rows(0).Item("UserName").ToString() & " - " & DS.Tables("ACC_D_E").Rows(0).Item("NumB").ToString()
        Else
            ' With no stored row, Read_NumB_ACC_D is asked for the numbering of a new voucher of
            ' kind NoInv, and the title shows "New".
            Read_NumB_ACC_D(NoInv, NumB, SNumRec.Text) : Me.Text = "Invoice Payment / " & Users_UserName & " - New"
        End If
        ' DS.Clear empties every table of the shared DataSet before the next read. Garsarex runs
        ' after SDate and Audit are set.
        DS.Clear() : Garsarex()
    End Sub
    ''' <summary>
    ''' Sets Ok to False when another voucher of the same kind (Code 2, same NoInv) already uses the
    ''' receipt number in SNumRec. Ok is True when no row matches or when the first match is this
    ''' voucher (Number = NumRec). Each of the three branches runs the same parameterised query for
    ''' one DatabaseType.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_D] Where [Code] = 2 And [NoInv] = @NoInv And [NumRec] = @NumRec"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NoInv", NoInv)
            GSQLCmd.Parameters.AddWithValue("@NumRec", SNumRec.Text)
            ' Only the first row is read. HasRows tells an empty result apart from a match.
            GDR = GSQLCmd.ExecuteReader : GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            ElseIf GDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf GDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "Select [Number] From [ACC_D] Where [Code] = 2 And [NoInv] = ? And [NumRec] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("?", NoInv)
            AccessCmd.Parameters.AddWithValue("?", SNumRec.Text)
            AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            ElseIf AccessDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number From ACC_D Where Code = 2 And NoInv = @NoInv And NumRec = @NumRec"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NoInv", NoInv)
            MySQLCmd.Parameters.AddWithValue("@NumRec", SNumRec.Text)
            MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            ElseIf MyDR.Item("Number") = NumRec Then
                Ok = True
            ElseIf MyDR.Item("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        ' Any error forces Ok to False, so S_Save takes the "number exists" path and does not
        ' save.
        If Err.Number <> 0 Then Ok = False
    End Sub
    ''' <summary>
    ''' Writes the voucher in a fixed order: undo any earlier posting, delete the old ACC_E lines,
    ''' fill or create the ACC_D row, insert one ACC_E line, then post again if Send is set. It
    ''' expects S_Save to have opened the connection.
    ''' </summary>
    Private Sub SS_Save()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        ' A stored voucher that was posted has each ACC_E line reversed by calling Make_HR and
        ' Ins_To_Pay with the negated amount and the same side flags used when it was posted.
        ' Without this, saving twice would double the balances. For example, a receipt of 100
        ' posted +100 on both accounts, and re-saving first applies -100 to each.
        If NumRec > 0 Then
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumRec, "ACC_D", DS)
            If DS.Tables("ACC_D").Rows(0).Item("Send").ToString() = True Then
                Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumRec, "ACC_E", DS)
                For I = 0 To DS.Tables("ACC_E").Rows.Count - 1
                    ' A line with Maden set is a payment line: the customer side takes True, CodeD
                    ' from ACC_D takes False, and Ins_To_Pay takes False. A receipt line holds
                    ' Daen, so the flags are swapped. This mirrors the posting at the end of this
                    ' method.
                    If Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString()) <> 0 Then
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString()), DS.Tables("ACC_E").Rows(I).Item("Money").ToString(), True, DS.Tables("ACC_E").Rows(I).Item("Code").ToString(), DS.Tables("ACC_E").Rows(I).Item("Number").ToString(), DS.Tables("ACC_E").Rows(I).Item("Date").ToString())
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString()), DS.Tables("ACC_E").Rows(I).Item("Money").ToString(), False, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString(), DS.Tables("ACC_E").Rows(I).Item("Number").ToString(), DS.Tables("ACC_E").Rows(I).Item("Date").ToString())
                        Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(I).Item("Maden").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("Type").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("NumDoc").ToString()), False, Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("Number").ToString()), DS.Tables("ACC_E").Rows(I).Item("Date").ToString(), DS.Tables("ACC_E").Rows(I).Item("Code").ToString(), DS.Tables("ACC_E").Rows(I).Item("Name").ToString(), Val(DS.Tables("ACC_E").Rows(I).Item("NumCode").ToString()))
                    Else
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Daen").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString()), DS.Tables("ACC_E").Rows(I).Item("Money").ToString(), False, DS.Tables("ACC_E").Rows(I).Item("Code").ToString(), DS.Tables("ACC_E").Rows(I).Item("Number").ToString(), DS.Tables("ACC_E").Rows(I).Item("Date").ToString())
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(I).Item("Daen").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString()), DS.Tables("ACC_E").Rows(I).Item("Money").ToString(), True, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString(), DS.Tables("ACC_E").Rows(I).Item("Number").ToString(), DS.Tables("ACC_E").Rows(I).Item("Date").ToString())
                        Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(I).Item("Daen").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("Type").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("NumDoc").ToString()), True, Val(DS.Tables("ACC_E").Rows(I).Item("SolM").ToString()), Val(DS.Tables("ACC_E").Rows(I).Item("Number").ToString()), DS.Tables("ACC_E").Rows(I).Item("Date").ToString(), DS.Tables("ACC_E").Rows(I).Item("Code").ToString(), DS.Tables("ACC_E").Rows(I).Item("Name").ToString(), Val(DS.Tables("ACC_E").Rows(I).Item("NumCode").ToString()))
                    End If
                Next I
                DS.Tables("ACC_E").Clear()
            End If
            DS.Clear()
            ' Only the lines are deleted. The ACC_D row is kept and overwritten below, so NumRec
            ' stays the same.
            Data_Delete("ACC_E", " Where [Number] = " & NumRec)
        End If
        ' For a new voucher, Add_Rec_Empty creates a blank ACC_D row and returns its Number. That
        ' becomes NumRec, so the update below targets it.
        If NumRec = 0 Then Read_NumB_ACC_D(NoInv, NumB, "") : NumRec = Add_Rec_Empty(12, "ACC_D")
        ' The payment method picks the counter-account. " Cheques" must match with its leading
        ' space, exactly as in SNumInv_SelectedIndexChanged, and it keeps the cheque fields. Cash
        ' and Bank clear Customer and NCustomer. Any other text leaves CodeD and NameD as loaded.
        Select Case SNumInv.Text
            Case " Cheques" : CodeD = Users_Code11 : NameD = Users_Name11
            Case "Cash" : Customer.Text = "" : NCustomer.Text = 0 : CodeD = Users_Code1 : NameD = Users_Name1
            Case "Bank" : Customer.Text = "" : NCustomer.Text = 0 : CodeD = Users_Text05 : NameD = Users_Text06
        End Select
        Dim C As String, N As String
        ' N is the cheque date in dd/MM/yyyy form, the form Fill_Card parses back, or empty when
        ' no cheque customer is set.
        If Customer.Text = "" Then N = "" Else N = Format(CCode.Value, "dd/MM/yyyy")
        ' C is the status label chosen by Send, written to SSend, with its To_English form in
        ' SSendE.
        If Send = True Then C = "مرحل" Else C = "غير مرحل"
        ' For a receipt, the header takes Maden = Amount, Daen = 0 and Betwen = +Amount, and the
        ' line takes Daen = Amount. Audit is reset to False on every save.
        If NoInv = "إيصال قبض" Then
            Data_UpDate("ACC_D", "[NoInv] = 'إيصال قبض', [NoInvE] = 'Receipt Voucher', [NumB] = " & NumB & ", [Code] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & SqlText(SNumRec.Text) & "', [Maden] = " & Val(Amount.Text) & ", [Daen] = 0, [Betwen] = " & Val(Amount.Text) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [CodeD] = '" & SqlText(CodeD) & "', [NameD] = '" & SqlText(NameD) & "', [Note] = '" & SqlText(Notes.Text) & "', [SP] = " & Change_To_String(SP.Checked) & ", [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & C & "', [SSendE] = '" & To_English(C) & "', [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            ' C is reused to carry the payment method into the line's SNumInv column.
            C = SNumInv.Text
            Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(SMoney.Text) & "', '" & SqlText(RMoney.Text) & "', " & Val(SolM.Text) & ", " & NumCode & ", '" & SqlText(SCode.Text) & "', '" & SqlText(SName.Text) & "', 0, " & Val(Amount.Text) & ", '" & SqlText(Note.Text) & "', " & Change_To_String(False) & ", '" & SqlText(C) & "', 0, '" & SqlText(SNumDoc.Text) & "', " & Val(NumDoc.Text) & ", 0, " & Val(NCustomer.Text) & ", '" & N & "', '" & SqlText(Customer.Text) & "', '" & Format(SDate.Value, S_Date) & "'")
        ElseIf NoInv = "إيصال دفع" Then
            ' For a payment, the header takes Daen = Amount and Betwen = -Amount, so 40 gives
            ' Betwen -40.
            Data_UpDate("ACC_D", "[NoInv] = 'إيصال دفع', [NoInvE] = 'Payment Voucher', [NumB] = " & NumB & ", [Code] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & SqlText(SNumRec.Text) & "', [Daen] = " & Val(Amount.Text) & ", [Maden] = 0, [Betwen] = " & (-Val(Amount.Text)) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [CodeD] = '" & SqlText(CodeD) & "', [NameD] = '" & SqlText(NameD) & "', [Note] = '" & SqlText(Notes.Text) & "', [SP] = " & Change_To_String(SP.Checked) & ", [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & C & "', [SSendE] = '" & To_English(C) & "', [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            C = SNumInv.Text
            ' The column list names Daen before Maden, so the same value order puts 0 in Daen and
            ' Amount in Maden, the reverse of the receipt line.
            Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Daen], [Maden], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(SMoney.Text) & "', '" & SqlText(RMoney.Text) & "', " & Val(SolM.Text) & ", " & NumCode & ", '" & SqlText(SCode.Text) & "', '" & SqlText(SName.Text) & "', 0, " & Val(Amount.Text) & ", '" & SqlText(Note.Text) & "', " & Change_To_String(False) & ", '" & SqlText(C) & "', 0, '" & SqlText(SNumDoc.Text) & "', " & Val(NumDoc.Text) & ", 0, " & Val(NCustomer.Text) & ", '" & N & "', '" & SqlText(Customer.Text) & "', '" & Format(SDate.Value, S_Date) & "'")
        End If
        ' Posting when Send is set. Only the customer-side Make_HR result is checked. A negative
        ' result shows the credit-limit warning, but the save still goes ahead.
        If Send Then
            ' Ins_To_Pay gets the date as text in S_Date format, while Make_HR gets the DateTime
            ' value.
            Dim D As String = Format(SDate.Value, S_Date)
            If NoInv = "إيصال قبض" Then
                Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, True, CodeD, NumRec, SDate.Value)
                If Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, False, SCode.Text, NumRec, SDate.Value) < 0 Then MsgBox("The account " & SCode.Text & " - " & SName.Text & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                Ins_To_Pay(Val(Amount.Text), 0, Val(NumDoc.Text), True, Val(SolM.Text), NumRec, D, SCode.Text, SName.Text, NumCode)
            ElseIf NoInv = "إيصال دفع" Then
                Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, False, CodeD, NumRec, SDate.Value)
                If Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, True, SCode.Text, NumRec, SDate.Value) < 0 Then MsgBox("The account " & SCode.Text & " - " & SName.Text & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                Ins_To_Pay(Val(Amount.Text), 0, Val(NumDoc.Text), False, Val(SolM.Text), NumRec, D, SCode.Text, SName.Text, NumCode)
            End If
        End If
        Cursor = Cursors.Default
        Me.Text = "Invoice Payment / " & Users_UserName
    End Sub
    ''' <summary>
    ''' Checks and runs a save while holding the connection opened by Open_Net, and closes it on
    ''' every exit path. Ok reports the outcome to CmdExit_Click. Saving requires a found customer
    ''' (NumCode not 0) and an invoice number. An empty receipt number skips the duplicate test.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        Open_Net()
        If NumCode = 0 Then MsgBox("You may not save, without the customer Name", MsgBoxStyle.Exclamation, STitle) : SCode.Focus() : Ok = False : Close_Net() : Exit Sub
        If SNumDoc.Text = "" Then MsgBox("You may not save, without the invoice number", MsgBoxStyle.Exclamation, STitle) : SNumDoc.Focus() : Ok = False : Close_Net() : Exit Sub
        If Trim(SNumRec.Text) = "" Then Ok = True Else Is_Older()
        If Ok = True Then
            ' A user without right 12, on a voucher not yet posted, is asked whether to post only
            ' if they hold right 37. Yes posts, No saves unposted, Cancel aborts. Without right 37
            ' the voucher is saved unposted. Users with right 12, and vouchers already posted, are
            ' always posted.
            If Users_Check(12) = False And Send = False Then
                If Users_Check(37) = True Then i = MsgBox("Do you want to confirm receipt ?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, STitle) Else i = MsgBoxResult.No
                If i = MsgBoxResult.Cancel Then Ok = False : Close_Net() : Exit Sub
                If i = MsgBoxResult.Yes Then Send = True Else Send = False
            Else
                Send = True
            End If
            ' Garsarex runs again because saving can change what is allowed. Is_Save(21) is raised
            ' for other code to read.
            If Ok Then SS_Save() : Garsarex() : Is_Save(21) = True : SCode.Focus()
        Else
            ' The receipt number is taken by another voucher: a fresh number is loaded and Ok
            ' stays False, so the user must save again and CmdExit_Click does not close.
            MsgBox("Receipt number entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
            Read_NumB_ACC_D(NoInv, NumB, SNumRec.Text) : SNumRec.Focus() : Ok = False
        End If
        Close_Net()
    End Sub
    ''' <summary>
    ''' Turns permissions into control states. This method only ever lowers New_Edit(21). An audited
    ''' voucher is locked unless the user holds L29. Users without L0 are locked once today passes
    ''' SDate plus (Users_Text03 - 1) days.
    ''' </summary>
    Private Sub Garsarex()
        On Error Resume Next
        If Audit = True And Users_CheckL(29) = False Then New_Edit(21) = False
        If Users_CheckL(0) = False And New_Edit(21) = True Then
            If Val(Users_Text03) > 0 Then
                Dim T As Date, D As Date = SDate.Value
                ' For example, Users_Text03 = 3 and SDate on day 10 give D on day 12. Editing is
                ' allowed on days 10 to 12 and locked from day 13. A value of 0 or less skips the
                ' limit.
                D = DateAdd("D", Val(Users_Text03) - 1, D)
                T = Now.Date
                If T > D Then New_Edit(21) = False
            End If
        End If
        CmdSave.Enabled = New_Edit(21)
        SP.Visible = Users_CheckL(26)
        CmdPrint.Enabled = Users_CheckL(25)
        EditAC.Enabled = Users_EmpChk(12)
        MoveAC.Enabled = Users_CheckL(153)
        ' The receipt number can be typed only by users holding L0. Everyone else keeps the number
        ' from Read_NumB_ACC_D.
        SNumRec.ReadOnly = Not Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Prints from the local Report.mdb Access file. It empties four tables, writes one row each
    ''' from the form, then loads ACC_D, ACC_E and Temp into DataReportSet for report 104.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim TXT As String = "", TXT1 As String = "", Rs As New ADODB.Recordset
        Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SqlText(SMoney.Text) & "'", "ACC_Y", DS)
        ' Splits the amount for wording. The whole part is kept as is, and the fraction is scaled
        ' by the currency's SolO from ACC_Y. For example, "12.5" with SolO 100 gives 12 and 0.5 ×
        ' 100 = 50. Without a dot, TXT1 stays empty and is worded as 0.
        If Amount.Text.Contains(".") Then TXT = Amount.Text.Substring(0, Amount.Text.IndexOf(".")) : TXT1 = Val(Amount.Text.Substring(Amount.Text.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString()) Else TXT = Val(Amount.Text)
        TXT = NumberToEnWord(Val(TXT), True) : TXT1 = NumberToEnWord(Val(TXT1), True)
        ' State 1 is the ADO open state. Closing first lets Open run again on a connection left
        ' open by an earlier print.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        ' The tables are emptied first, so the report shows only this voucher.
        dbTemp.Execute("Delete * From [Temp]") : dbTemp.Execute("Delete * From [ACC_D]") : dbTemp.Execute("Delete * From [ACC_E]") : dbTemp.Execute("Delete * From [Constants]")
        ' Each block writes only when Open_Rec returns 0.
        If Open_Rec(dbTemp, Rs, "Select * From [ACC_D]") = 0 Then
            Rs.AddNew() : Rs.Fields("Date").Value = SDate.Value : Rs.Fields("NumB").Value = NumB
            Rs.Fields("NumRec").Value = SNumRec.Text : Rs.Fields("NoInv").Value = NoInv : Rs.Fields("NoInvE").Value = To_English(NoInv)
            Rs.Fields("Maden").Value = Val(Amount.Text) : Rs.Fields("Money").Value = SMoney.Text : Rs.Fields("RMoney").Value = RMoney.Text
            Rs.Fields("SolM").Value = Val(SolM.Text) : Rs.Fields("CodeD").Value = CodeD : Rs.Fields("NameD").Value = NameD
            ' The printed UserName is the salesman of the selected invoice, not the logged-in
            ' user.
            Rs.Fields("Note").Value = Notes.Text : Rs.Fields("UserName").Value = SalesMan.Text : Rs.Update()
        End If
        If Open_Rec(dbTemp, Rs, "Select * From [ACC_E]") = 0 Then
            Rs.AddNew() : Rs.Fields("Money").Value = SMoney.Text : Rs.Fields("RMoney").Value = RMoney.Text
            Rs.Fields("SolM").Value = Val(SolM.Text) : Rs.Fields("Code").Value = SCode.Text : Rs.Fields("Name").Value = SName.Text
            Rs.Fields("Maden").Value = Val(Amount.Text) : Rs.Fields("Note").Value = Note.Text : Rs.Fields("SNumInv").Value = SNumInv.Text
            Rs.Fields("SNumDoc").Value = SNumDoc.Text
            If Customer.Text = "" Then Rs.Fields("CCode").Value = "" Else Rs.Fields("CCode").Value = Format(CCode.Value, "dd/MM/yyyy")
            Rs.Fields("Customer").Value = Customer.Text : Rs.Fields("NCustomer").Value = NCustomer.Text
            Rs.Fields("Date").Value = SDate.Value : Rs.Update()
        End If
        If Open_Rec(dbTemp, Rs, "Select * From [Temp]") = 0 Then
            Rs.AddNew() : Rs.Fields("Total1").Value = TXT : Rs.Fields("Total2").Value = TXT1
            ' Money2 takes ACC_Y's PMoney for the currency, read with the SolO value above.
            Rs.Fields("Money1").Value = SMoney.Text : Rs.Fields("Money2").Value = DS.Tables("ACC_Y").Rows(0).Item("PMoney").ToString()
            Rs.Update()
        End If
        If Open_Rec(dbTemp, Rs, "Select * From [Constants]") = 0 Then Rs.AddNew() : Rs.Fields("Title1").Value = Users_Title1 : Rs.Fields("Title2").Value = Users_Title2 : Rs.Fields("Title3").Value = Users_Title3 : Rs.Fields("Digits").Value = Users_Digits : Rs.Update()
        Rs.Close() : dbTemp.Close() : DS.Clear()
        ReportCon.Open()
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_D]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_D")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_E]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_E")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Temp]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Temp")
        ReportCon.Close() : ClassReportE.Print_Crystal(DataReportSet, 104, False)
        ' The shared report DataSet is cleared, so the next print does not add to these rows.
        DataReportSet.Clear()
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' The prompt appears only when saving is allowed and right 3 is held. Yes saves and closes
        ' only if Ok stays True, No closes without saving, and Cancel keeps the form open.
        If CmdSave.Enabled And Users_Check(3) Then
            i = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, STitle)
            If i = MsgBoxResult.Cancel Then Exit Sub Else Ok = True
            Cursor = Cursors.WaitCursor : If i = MsgBoxResult.Yes Then S_Save()
            Cursor = Cursors.Default : If Ok Then Me.Close()
        Else : Me.Close()
        End If
    End Sub
    Private Sub FrmQNE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F10 and Escape focus a button and send Enter, so the same Click handlers and their
        ' checks run.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.Escape Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmQNE2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read_Money fills SMoney and its parallel symbol and rate lists. The global T_NumRec
        ' picks the voucher to open, and Fill_Card(True) applies the user's defaults first.
        Read_Money(SMoney, LRMoney, LSolM)
        NumRec = T_NumRec
        Fill_Card(True)
    End Sub
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' The hidden lists share SMoney's index, so choosing a currency brings in its symbol and
        ' rate.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub
    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' A rate of 0 or an empty rate becomes 1, while typing only once the box is left. The
        ' assignment raises this event once more and then stops.
        If Val(SolM.Text) = 0 And Not SolM.Focused Then SolM.Text = 1
    End Sub

    Private Sub SolM_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.Leave
        ' On leaving the box, an empty or zero rate becomes 1, so the value saved through
        ' Val(SolM.Text) is not 0.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub
    ''' <summary>
    ''' Mirrors the chosen invoice index onto the hidden combos and shows that invoice's date, net
    ''' amount, kind, currency and salesman. NumDoc's text becomes the Number saved as the line's
    ''' NumDoc.
    ''' </summary>
    Private Sub SNumDoc_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SNumDoc.SelectedIndexChanged
        On Error Resume Next
        NumDoc.SelectedIndex = SNumDoc.SelectedIndex
        LDateI.SelectedIndex = SNumDoc.SelectedIndex
        LSolNet.SelectedIndex = SNumDoc.SelectedIndex
        LNoInv.SelectedIndex = SNumDoc.SelectedIndex
        LSalesMan.SelectedIndex = SNumDoc.SelectedIndex
        LMoney.SelectedIndex = SNumDoc.SelectedIndex
        DateI.Text = LDateI.Text
        SolNet.Text = LSolNet.Text
        NoInvI.Text = LNoInv.Text
        MoneyI.Text = LMoney.Text
        SalesMan.Text = LSalesMan.Text
    End Sub
    Private Sub SNumInv_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SNumInv.SelectedIndexChanged
        ' The cheque fields are usable only for " Cheques". SS_Save clears Customer and NCustomer
        ' for Cash and Bank anyway.
        If SNumInv.Text = " Cheques" Then
            Customer.Enabled = True : NCustomer.Enabled = True : CCode.Enabled = True
        Else
            Customer.Enabled = False : NCustomer.Enabled = False : CCode.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Each change looks the code up in ACC_A. A match sets NumCode, the name, Mos and the invoice
    ''' list. No match, or an empty code, clears the invoice fields and sets NumCode to 0, which
    ''' S_Save refuses to save.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Dim DS1 As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'", "ACC_A", DS1)
            If DS1.Tables("ACC_A").Rows.Count > 0 Then
                Mos = DS1.Tables("ACC_A").Rows(0).Item("Mos").ToString
                NumCode = Val(DS1.Tables("ACC_A").Rows(0).Item("Number").ToString)
                SName.Text = DS1.Tables("ACC_A").Rows(0).Item("Name").ToString
                Read_SNumDoc()
            Else
                SNumDoc.Items.Clear() : NumDoc.Items.Clear() : LDateI.Items.Clear() : LSolNet.Items.Clear()
                LNoInv.Items.Clear() : LSalesMan.Items.Clear() : LMoney.Items.Clear()
                SNumDoc.Text = "" : NoInvI.Text = "" : DateI.Text = "" : SolNet.Text = ""
                SalesMan.Text = "" : MoneyI.Text = "" : SName.Text = "" : NumCode = 0 : NumDoc.Text = 0
            End If
            DS1.Tables("ACC_A").Clear()
        Else
            SNumDoc.Items.Clear() : NumDoc.Items.Clear() : LDateI.Items.Clear() : LSolNet.Items.Clear()
            LNoInv.Items.Clear() : LSalesMan.Items.Clear() : LMoney.Items.Clear()
            SNumDoc.Text = "" : NoInvI.Text = "" : DateI.Text = "" : SolNet.Text = "" : SalesMan.Text = ""
            MoneyI.Text = "" : SName.Text = "" : NumCode = 0 : NumDoc.Text = 0
        End If
    End Sub
    ''' <summary>
    ''' Reverse lookup by name, done only while SCode is empty. Setting SCode fires
    ''' SCode_TextChanged, which fills in the rest. An unknown name clears the invoice fields but
    ''' keeps the typed name.
    ''' </summary>
    Private Sub SName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        If SName.Text <> "" And SCode.Text = "" Then
            Dim DS1 As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & SqlText(SName.Text) & "'", "ACC_A", DS1)
            If DS1.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = DS1.Tables("ACC_A").Rows(0).Item("Number").ToString
                SCode.Text = DS1.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                SNumDoc.Items.Clear() : NumDoc.Items.Clear() : LDateI.Items.Clear() : LSolNet.Items.Clear()
                LNoInv.Items.Clear() : LSalesMan.Items.Clear() : LMoney.Items.Clear()
                SNumDoc.Text = "" : NoInvI.Text = "" : DateI.Text = "" : SolNet.Text = ""
                SalesMan.Text = "" : MoneyI.Text = "" : NumCode = 0 : NumDoc.Text = 0
            End If
            DS1.Clear()
        End If
    End Sub
    Private Sub SNumRec_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SNumRec.KeyDown, SMoney.KeyDown, Note.KeyDown, SNumInv.KeyDown, SP.KeyDown, SDate.KeyDown, RMoney.KeyDown, NCustomer.KeyDown, CCode.KeyDown, Customer.KeyDown, SNumDoc.KeyDown, Amount.KeyDown, SolM.KeyDown
        ' Enter moves to the next control for the fields listed.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' Enter with a known customer just moves on.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then SendKeys.Send("{TAB}") : Exit Sub
        ' And binds tighter than Or, so the search opens on F4 or on Enter with no customer, and
        ' only when EmpChk(11) is held. tCode and tName seed FrmALE2, and column 1 of the chosen
        ' row goes into SCode, which triggers the lookup.
        If (e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Enter And NumCode = 0) And Users_EmpChk(11) Then
            Dim TR As New FrmALE2 : tCode = SCode.Text : tName = SName.Text : i = TR.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                SCode.Text = TR.DG.Item(1, TR.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then SendKeys.Send("{TAB}") : Exit Sub
        If (e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Enter And NumCode = 0) And Users_EmpChk(11) Then
            Dim TR As New FrmALE2 : tCode = SCode.Text : tName = SName.Text : i = TR.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                SCode.Text = TR.DG.Item(1, TR.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub
    Private Sub SNumRec_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SNumRec.KeyPress, Customer.KeyPress, Note.KeyPress, Notes.KeyPress, RMoney.KeyPress, SName.KeyPress
        ' Apostrophes are refused in these text boxes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, NCustomer.KeyPress
        ' Only backspace (8), minus (45) and digits (48 to 57) are allowed.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, Amount.KeyPress
        ' Same as for codes, plus the dot (46) for decimal amounts and rates.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then e.Handled = False Else e.Handled = True
    End Sub
    Private Sub Label10_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label10.MouseDown
        ' The menu applies only to a found customer whose Mos is 1. T_NumRec and tCode are set on
        ' any mouse button, for use by forms opened from that menu.
        If NumCode = 0 Or Mos <> 1 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then PopMnu.Show(MousePosition.X, MousePosition.Y)
        T_NumRec = NumCode : tCode = SCode.Text
    End Sub
    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim T As New FrmANE2
        ' Globals prepare FrmANE2. Users_Check(10) chooses a modeless window over a modal one,
        ' here and in MoveAC_Click.
        New_Edit(1) = Users_EmpChk(12) : Is_Save(1) = False : GSearch(2) = ""
        If Users_Check(10) Then T.Show(Me) Else T.ShowDialog(Me)
    End Sub
    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim T As New FrmIAE2
        If Users_Check(10) Then T.Show(Me) Else T.ShowDialog(Me)
    End Sub
    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        ' Works only for a saved voucher. Its Number and date are passed to FrmSEE3 through
        ' tNumInv and F_Date.
        If NumRec = 0 Then Exit Sub
        Dim F As New FrmSEE3
        tNumInv = NumRec : F_Date = SDate.Value : CardG_SP = False : F.ShowDialog(Me)
    End Sub
End Class
