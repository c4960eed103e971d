''' <summary>
''' Edits one invoice settlement voucher, keyed by NumRec, where 0 means a new record. Fill_Card
''' loads the header row from ACC_D_E into the controls. Choosing an account by code or name fills
''' SNumDoc from Stock_F, along with hidden combo boxes that share its item order. S_Save validates
''' the input, checks the receipt number with Is_Older and decides on posting before SS_Save writes
''' one ACC_D header and one ACC_E line. Ok, Send, Audit, NoInv and NumRec are shared between these
''' steps, and Garsarex re-derives button states after loading and saving. Printing copies the
''' on-screen values into a local report database.
''' </summary>
Public Class FrmQNA2
    ''' <summary>
    ''' Voucher type. Fill_Card replaces it from the loaded row. SS_Save writes ACC_D and ACC_E only
    ''' when it equals one of the two literals it tests, so any other value saves nothing.
    ''' </summary>
    Dim NoInv As String = "إيصال قبض"
    ''' <summary>
    ''' Shared dataset reused by several reads. Each user clears it or its table afterwards, so a
    ''' later read does not see rows left over from an earlier one.
    ''' </summary>
    Dim DS As New DataSet
    ''' <summary>
    ''' Counter account code stored in ACC_D. SS_Save replaces it according to the payment method
    ''' chosen in SNumInv.
    ''' </summary>
    Dim CodeD As String
    Dim NameD As String
    ''' <summary>
    ''' Result flag passed between methods. Is_Older and S_Save set it, and CmdExit_Click reads it
    ''' after saving to decide whether the form may close.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Posted state of the voucher. When it is true, SS_Save posts the amounts after writing the
    ''' rows, and on the next save it first reverses that earlier posting.
    ''' </summary>
    Dim Send As Boolean
    ''' <summary>
    ''' Loaded from the row. Garsarex uses it to block saving unless permission 29 is held.
    ''' </summary>
    Dim Audit As Boolean
    ''' <summary>
    ''' Number of the ACC_D row being edited. It is 0 for a new voucher until SS_Save assigns one
    ''' through Add_Rec_Empty.
    ''' </summary>
    Dim NumRec As Integer
    ''' <summary>
    ''' Number of the chosen account in ACC_A. While it is 0, saving is refused, and Enter in the
    ''' code or name box opens the account picker.
    ''' </summary>
    Dim NumCode As Integer
    ''' <summary>
    ''' Voucher sequence number, loaded from the row or delegated to Read_NumB_ACC_D, and written to
    ''' ACC_D and to the printed report.
    ''' </summary>
    Dim NumB As Integer
    ''' <summary>
    ''' Shared holder for message-box and dialog results.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Read from the account row. Label10 only opens its menu when this equals 1.
    ''' </summary>
    Dim Mos As Integer
    ''' <summary>
    ''' Hidden lists filled by Read_Money in the same order as SMoney, so one index selects the
    ''' matching values for RMoney and SolM.
    ''' </summary>
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox
    ''' <summary>
    ''' Hidden combo boxes kept in the same item order as SNumDoc, one entry per Stock_F row. An
    ''' index chosen in SNumDoc therefore selects the matching invoice data in each of them.
    ''' </summary>
    Dim NumDoc As New ComboBox
    Dim LDateI As New ComboBox
    Dim LSolNet As New ComboBox
    Dim LNoInv As New ComboBox
    Dim LSalesMan As New ComboBox
    Dim LMoney As New ComboBox
    '----------------------------------------------------------------------------
    '   SQL Text
    '----------------------------------------------------------------------------
    Private Function SqlText(ByVal Value As String) As String
        ' Doubles each single quote so the value can sit inside a quoted SQL literal. For example,
        ' ab'c becomes ab''c.
        Return Replace(Value, "'", "''")
    End Function
    '----------------------------------------------------------------------------
    '   Read Source
    '----------------------------------------------------------------------------
    Private Sub Read_SNumDoc()
        ' Reloads the invoice list for the account in SCode. Errors are ignored, so a failed read
        ' leaves the lists empty rather than stopping the form.
        On Error Resume Next
        ' Clearing the items can reset the box text, so the typed or loaded invoice number is kept
        ' here and put back at the end.
        Dim OldNumDoc As String = SNumDoc.Text
        ' Only rows of this account whose CodeInv is at most 2, or exactly 8, are listed.
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Code] = '" & SqlText(SCode.Text) & "' And (CodeInv <= 2 Or CodeInv = 8)", "Stock_F", DS)
        SNumDoc.Items.Clear()
        NumDoc.Items.Clear()
        LDateI.Items.Clear()
        LSolNet.Items.Clear()
        LNoInv.Items.Clear()
        LSalesMan.Items.Clear()
        LMoney.Items.Clear()

        ' Sorting must stay off. Otherwise the same index would point to different rows in
        ' different boxes, and SNumDoc_SelectedIndexChanged would copy mismatched values.
        SNumDoc.Sorted = False
        NumDoc.Sorted = False
        LDateI.Sorted = False
        LSolNet.Sorted = False
        LNoInv.Sorted = False
        LSalesMan.Sorted = False
        LMoney.Sorted = False

        ' Each row adds one entry to every box in the same pass, which keeps the position of entry
        ' i identical across all of them.
        For i As Integer = 0 To DS.Tables("Stock_F").Rows.Count - 1
            LNoInv.Items.Add(DS.Tables("Stock_F").Rows(i).Item("NoInv").ToString)
            NumDoc.Items.Add(DS.Tables("Stock_F").Rows(i).Item("Number").ToString)
            SNumDoc.Items.Add(DS.Tables("Stock_F").Rows(i).Item("NumInv").ToString)
            LSolNet.Items.Add(DS.Tables("Stock_F").Rows(i).Item("SolNet").ToString)
            LSalesMan.Items.Add(DS.Tables("Stock_F").Rows(i).Item("SalesMan").ToString)
            LMoney.Items.Add(DS.Tables("Stock_F").Rows(i).Item("Money").ToString)
            LDateI.Items.Add(Format(CDate(DS.Tables("Stock_F").Rows(i).Item("Date").ToString), "dd/MM/yyyy"))
        Next
        ' Emptied so the next read into this table starts without these rows.
        DS.Tables("Stock_F").Clear()
        SNumDoc.Text = OldNumDoc
    End Sub
    '----------------------------------------------------------------------------
    '   Fill Card
    '----------------------------------------------------------------------------
    Private Sub Fill_Card(ByVal MR As Boolean)
        ' Resets the form and loads the voucher NumRec. Passing True also restores the default
        ' currency and rate and clears the account, which the Load handler does.
        On Error Resume Next
        If MR Then
            SolM.Text = Users_SolM1
            NoInv = "إيصال قبض"
            NumCode = 0
            SCode.Text = ""
            SName.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
        End If

        ' All invoice lists and display fields are cleared before the read, so a voucher that is
        ' not found shows an empty card.
        SNumDoc.Items.Clear()
        NumDoc.Items.Clear()
        LDateI.Items.Clear()
        LSolNet.Items.Clear()
        LNoInv.Items.Clear()
        LSalesMan.Items.Clear()
        LMoney.Items.Clear()
        Amount.Text = 0
        Send = False
        SNumDoc.Text = ""
        NoInvI.Text = ""
        DateI.Text = ""
        SolNet.Text = ""
        SalesMan.Text = ""
        MoneyI.Text = ""
        ' Defaults for a new voucher: dated today, paid in cash, not audited and not posted.
        SDate.Value = Now.Date
        SNumInv.Text = "Cash"
        CodeD = ""
        Note.Text = ""
        Notes.Text = ""
        Customer.Text = ""
        NCustomer.Text = 0
        CCode.Value = Now.Date
        NumB = 0
        Audit = False
        SP.Checked = False
        NameD = ""

        ' Clearing the error first makes the check after the read reflect only that read. A
        ' failure leaves the card cleared and skips Garsarex.
        Err.Clear()
        ' With NumRec at 0 no row matches, and control goes to the new-voucher branch.
        Read_To_DataSet("SELECT * FROM [ACC_D_E] Where [Number] = " & NumRec, "ACC_D_E", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_D_E").Rows.Count > 0 Then
            NumB = DS.Tables("ACC_D_E").Rows(0).Item("NumB").ToString
            NoInv = DS.Tables("ACC_D_E").Rows(0).Item("NoInv").ToString
            CodeD = DS.Tables("ACC_D_E").Rows(0).Item("CodeD").ToString
            NameD = DS.Tables("ACC_D_E").Rows(0).Item("NameD").ToString
            SNumRec.Text = DS.Tables("ACC_D_E").Rows(0).Item("NumRec").ToString
            SDate.Value = CDate(DS.Tables("ACC_D_E").Rows(0).Item("Date").ToString)
            SNumInv.Text = DS.Tables("ACC_D_E").Rows(0).Item("SNumInv").ToString
            SMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("Money").ToString
            RMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("ACC_D_E").Rows(0).Item("SolM").ToString
            ' The hidden lists are set as well, so their text matches the loaded currency.
            LRMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("RMoney").ToString
            LSolM.Text = DS.Tables("ACC_D_E").Rows(0).Item("SolM").ToString
            Notes.Text = DS.Tables("ACC_D_E").Rows(0).Item("Note").ToString
            Note.Text = DS.Tables("ACC_D_E").Rows(0).Item("E_Note").ToString
            SP.Checked = CBool(DS.Tables("ACC_D_E").Rows(0).Item("SP").ToString)
            Audit = CBool(DS.Tables("ACC_D_E").Rows(0).Item("Audit").ToString)
            Send = CBool(DS.Tables("ACC_D_E").Rows(0).Item("Send").ToString)
            ' An empty CCode means no cheque date was saved, so the voucher date is shown instead.
            If DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString = "" Then
                CCode.Value = CDate(DS.Tables("ACC_D_E").Rows(0).Item("Date").ToString)
            Else
                Dim CD As Date
                ' SS_Save writes this value as day/month/year, so an exact parse with the
                ' invariant culture is tried first. Other stored forms fall back to a general
                ' conversion in the current culture.
                If Date.TryParseExact(DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, CD) Then CCode.Value = CD Else CCode.Value = Convert.ToDateTime(DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString)
            End If

            Customer.Text = DS.Tables("ACC_D_E").Rows(0).Item("Customer").ToString
            NCustomer.Text = DS.Tables("ACC_D_E").Rows(0).Item("NCustomer").ToString
            NumCode = DS.Tables("ACC_D_E").Rows(0).Item("NumCode").ToString
            SCode.Text = DS.Tables("ACC_D_E").Rows(0).Item("E_Code").ToString
            SName.Text = DS.Tables("ACC_D_E").Rows(0).Item("Name").ToString
            SNumDoc.Text = DS.Tables("ACC_D_E").Rows(0).Item("SNumDoc").ToString
            ' SS_Save puts the amount on only one side and 0 on the other, so the sum gives the
            ' amount for either voucher type. For example, Maden 250 plus Daen 0 shows 250.
            Amount.Text = Val(DS.Tables("ACC_D_E").Rows(0).Item("Maden").ToString) + Val(DS.Tables("ACC_D_E").Rows(0).Item("Daen").ToString)

            Me.Text = "إيصال تسديد فاتورة / " & DS.Tables("ACC_D_E").Rows(0).Item("UserName").ToString & " - " & DS.Tables("ACC_D_E").Rows(0).Item("NumB").ToString
        Else
            ' New voucher: numbering is handed to Read_NumB_ACC_D with the current type and
            ' receipt number.
            Read_NumB_ACC_D(NoInv, NumB, SNumRec.Text)
            Me.Text = "إيصال تسديد فاتورة / " & Users_UserName & " - جديد"
        End If
        DS.Clear()
        ' Runs after loading because the permission checks depend on the loaded Audit flag and
        ' voucher date.
        Garsarex()
    End Sub
    '----------------------------------------------------------------------------
    '   Is Older
    '----------------------------------------------------------------------------
    Private Sub Is_Older()
        ' Sets Ok to True when no ACC_D row with Code 2 has the same type and receipt number, or
        ' when the matching row is this voucher. For example, with NumRec 40 and a match with
        ' Number 37, Ok becomes False.
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSqlCmd.CommandText = "Select [Number] From [ACC_D] Where [Code] = 2 And [NoInv] = '" & SqlText(NoInv) & "' And [NumRec] = '" & SqlText(SNumRec.Text) & "'"
            GDR = GSqlCmd.ExecuteReader
            ' Read moves to the first match, and HasRows tells whether any match exists. Only that
            ' first match is compared with NumRec.
            GDR.Read()

            If Not GDR.HasRows Then
                Ok = True
            Else
                If GDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf GDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "Select [Number] From [ACC_D] Where [Code] = 2 And [NoInv] = '" & SqlText(NoInv) & "' And [NumRec] = '" & SqlText(SNumRec.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()

            If Not AccessDR.HasRows Then
                Ok = True
            Else
                If AccessDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySqlCmd.CommandText = "Select Number From ACC_D Where Code = 2 And NoInv = '" & SqlText(NoInv) & "' And NumRec = '" & SqlText(SNumRec.Text) & "'"
            MyDR = MySqlCmd.ExecuteReader
            MyDR.Read()

            If Not MyDR.HasRows Then
                Ok = True
            Else
                If MyDR.Item("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR.Item("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
        End If
        ' Any error in the query or the comparison sets Ok to False. If the database type is none
        ' of the three handled, Ok keeps its previous value.
        If Err.Number <> 0 Then Ok = False
    End Sub
    '----------------------------------------------------------------------------
    '   SS Save
    '----------------------------------------------------------------------------
    Private Sub SS_Save()
        ' Writes the voucher. An existing voucher first has its posting reversed and its lines
        ' deleted, then the header is updated and one line is inserted, and the amounts are posted
        ' again when Send is set.
        On Error Resume Next
        Cursor = Cursors.WaitCursor

        Dim SSend As String

        Dim j As Integer

        ' An existing record that was posted before is undone, by replaying each stored line with
        ' its amount negated.
        If NumRec > 0 Then
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumRec, "ACC_D", DS)
            If CBool(DS.Tables("ACC_D").Rows(0).Item("Send").ToString) Then
                Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumRec, "ACC_E", DS)
                For j = 0 To DS.Tables("ACC_E").Rows.Count - 1
                    If Val(DS.Tables("ACC_E").Rows(j).Item("Maden").ToString) <> 0 Then
                        ' A line on the Maden side calls Make_HR for the line account with True
                        ' and for the header CodeD with False. A Daen line below swaps these
                        ' flags, so each call mirrors the one made when the line was posted.
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(j).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), DS.Tables("ACC_E").Rows(j).Item("Money").ToString, True, DS.Tables("ACC_E").Rows(j).Item("Code").ToString, DS.Tables("ACC_E").Rows(j).Item("Number").ToString, CDate(DS.Tables("ACC_E").Rows(j).Item("Date").ToString))
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(j).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), DS.Tables("ACC_E").Rows(j).Item("Money").ToString, False, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(j).Item("Number").ToString, CDate(DS.Tables("ACC_E").Rows(j).Item("Date").ToString))

                        Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(j).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("Type").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("NumDoc").ToString), False, Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("Number").ToString), DS.Tables("ACC_E").Rows(j).Item("Date").ToString, DS.Tables("ACC_E").Rows(j).Item("Code").ToString, DS.Tables("ACC_E").Rows(j).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(j).Item("NumCode").ToString))
                    Else
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(j).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), DS.Tables("ACC_E").Rows(j).Item("Money").ToString, False, DS.Tables("ACC_E").Rows(j).Item("Code").ToString, DS.Tables("ACC_E").Rows(j).Item("Number").ToString, CDate(DS.Tables("ACC_E").Rows(j).Item("Date").ToString))
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(j).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), DS.Tables("ACC_E").Rows(j).Item("Money").ToString, True, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(j).Item("Number").ToString, CDate(DS.Tables("ACC_E").Rows(j).Item("Date").ToString))

                        Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(j).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("Type").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("NumDoc").ToString), True, Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("Number").ToString), DS.Tables("ACC_E").Rows(j).Item("Date").ToString, DS.Tables("ACC_E").Rows(j).Item("Code").ToString, DS.Tables("ACC_E").Rows(j).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(j).Item("NumCode").ToString))
                    End If
                Next
                DS.Tables("ACC_E").Clear()
            End If
            DS.Clear()
            ' Old lines are always removed, even when they were never posted, because the insert
            ' below writes a fresh line on every save.
            Data_Delete("ACC_E", " Where [Number] = " & NumRec)
        End If

        ' A new voucher is numbered and given an empty ACC_D row. The update below can then target
        ' it by Number.
        If NumRec = 0 Then
            Read_NumB_ACC_D(NoInv, NumB, "")
            NumRec = Add_Rec_Empty(12, "ACC_D")
        End If

        '=================================================================================
        '   Select Case Code
        '=================================================================================
        Select Case SNumInv.Text
            Case " Cheques"
                CodeD = Users_Code11
                NameD = Users_Name11

            Case "Cash"
                Customer.Text = ""
                NCustomer.Text = 0
                CodeD = Users_Code1
                NameD = Users_Name1

            Case "Bank"
                Customer.Text = ""
                NCustomer.Text = 0
                CodeD = Users_Text05
                NameD = Users_Text06
        End Select

        Dim CCodeL As String
        ' The cheque date is stored only when a customer is entered, in the day/month/year form
        ' that Fill_Card parses exactly.
        If Customer.Text = "" Then
            CCodeL = ""
        Else
            CCodeL = Format(CCode.Value, "dd/MM/yyyy")
        End If

        ' One of two status labels is chosen from Send and stored together with its English form.
        If Send = True Then
            SSend = "مرحل"
        Else : SSend = "غير مرحل"
        End If

        If NoInv = "إيصال قبض" Then
            ' Receipt: the header takes the amount as Maden and as a positive Betwen, Daen is 0,
            ' and Audit is reset to False on every save.
            Data_UpDate("ACC_D", "[NoInv] = 'إيصال قبض', [NoInvE] = 'Receipt Voucher', [NumB] = " & NumB & ", [Code] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & SqlText(SNumRec.Text) & "', [Maden] = " & Val(Amount.Text) & ", [Daen] = 0, [Betwen] = " & Val(Amount.Text) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [CodeD] = '" & SqlText(CodeD) & "', [NameD] = '" & SqlText(NameD) & "', [Note] = '" & SqlText(Notes.Text) & "', [SP] = " & Change_To_String(SP.Checked) & ", [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SSend & "', [SSendE] = '" & SqlText(To_English(SSend)) & "', [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

            ' SSend is reused to carry the payment method text into the line's SNumInv column.
            SSend = SNumInv.Text
            ' The line puts the amount on the opposite side of the header. For example, an amount
            ' of 100 gives header Maden 100 and line Daen 100.
            Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(SMoney.Text) & "', '" & SqlText(RMoney.Text) & "', " & Val(SolM.Text) & ", " & NumCode & ", '" & SqlText(SCode.Text) & "', '" & SqlText(SName.Text) & "', 0, " & Val(Amount.Text) & ", '" & SqlText(Note.Text) & "', " & Change_To_String(False) & ", '" & SqlText(SSend) & "', 0, '" & SqlText(SNumDoc.Text) & "', " & Val(NumDoc.Text) & ", 0, " & Val(NCustomer.Text) & ", '" & CCodeL & "', '" & SqlText(Customer.Text) & "', '" & Format(SDate.Value, S_Date) & "'")
        ElseIf NoInv = "إيصال دفع" Then
            ' Payment: the header takes the amount as Daen, and Betwen is negated, so an amount of
            ' 100 gives Betwen -100.
            Data_UpDate("ACC_D", "[NoInv] = 'إيصال دفع', [NoInvE] = 'Payment Voucher', [NumB] = " & NumB & ", [Code] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & SqlText(SNumRec.Text) & "', [Daen] = " & Val(Amount.Text) & ", [Maden] = 0, [Betwen] = " & -Val(Amount.Text) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [CodeD] = '" & SqlText(CodeD) & "', [NameD] = '" & SqlText(NameD) & "', [Note] = '" & SqlText(Notes.Text) & "', [SP] = " & Change_To_String(SP.Checked) & ", [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SSend & "', [SSendE] = '" & SqlText(To_English(SSend)) & "', [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

            SSend = SNumInv.Text
            ' The column list names Daen before Maden while the values keep the same order as the
            ' receipt insert. The 0 therefore lands in Daen and the amount in Maden.
            Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Daen], [Maden], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(SMoney.Text) & "', '" & SqlText(RMoney.Text) & "', " & Val(SolM.Text) & ", " & NumCode & ", '" & SqlText(SCode.Text) & "', '" & SqlText(SName.Text) & "', 0, " & Val(Amount.Text) & ", '" & SqlText(Note.Text) & "', " & Change_To_String(False) & ", '" & SqlText(SSend) & "', 0, '" & SqlText(SNumDoc.Text) & "', " & Val(NumDoc.Text) & ", 0, " & Val(NCustomer.Text) & ", '" & CCodeL & "', '" & SqlText(Customer.Text) & "', '" & Format(SDate.Value, S_Date) & "'")
        End If

        If Send Then
            ' SSend now carries the formatted voucher date, which Ins_To_Pay receives as text.
            SSend = Format(SDate.Value, S_Date)
            If NoInv = "إيصال قبض" Then
                Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, True, CodeD, NumRec, SDate.Value)
                ' Only the account-side call is checked. A negative result shows a warning, but
                ' the save still completes.
                If Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, False, SCode.Text, NumRec, SDate.Value) < 0 Then
                    MsgBox("تجاوز الحساب " & SCode.Text & " - " & SName.Text & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                End If
                Ins_To_Pay(Val(Amount.Text), 0, Val(NumDoc.Text), True, Val(SolM.Text), NumRec, SSend, SCode.Text, SName.Text, NumCode)
            ElseIf NoInv = "إيصال دفع" Then
                Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, False, CodeD, NumRec, SDate.Value)
                If Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, True, SCode.Text, NumRec, SDate.Value) < 0 Then
                    MsgBox("تجاوز الحساب " & SCode.Text & " - " & SName.Text & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                End If
                ' Payment posting mirrors the receipt with the True/False flags swapped for CodeD
                ' and the account, and False passed to Ins_To_Pay.
                Ins_To_Pay(Val(Amount.Text), 0, Val(NumDoc.Text), False, Val(SolM.Text), NumRec, SSend, SCode.Text, SName.Text, NumCode)
            End If
        End If

        Cursor = Cursors.Default

        Me.Text = "إيصال تسديد فاتورة / " & Users_UserName
    End Sub
    '----------------------------------------------------------------------------
    '   S Save
    '----------------------------------------------------------------------------
    Private Sub S_Save()
        ' Opens the connection first and closes it on every exit path: after Cancel, after a
        ' failed check and at the end.
        On Error Resume Next
        Open_Net()
        ' An account and an invoice number are both required. Either one missing sets Ok to False
        ' without saving.
        If NumCode = 0 Then
            MsgBox("لا تستطيع الحفظ والترحيل دون إدخال حساب الزبون", MsgBoxStyle.Exclamation, STitle)
            SCode.Focus()
            Ok = False
        ElseIf SNumDoc.Text = "" Then
            MsgBox("لا تستطيع الحفظ والترحيل دون إدخال رقم الفاتورة", MsgBoxStyle.Exclamation, STitle)
            SNumDoc.Focus()
            Ok = False
        Else
            ' An empty receipt number skips the duplicate check.
            If Trim(SNumRec.Text) = "" Then Ok = True Else Is_Older()
            If Ok Then
                ' The user is asked about posting only when permission 12 is not held and the
                ' voucher is not yet posted. Without permission 37 the answer defaults to No, and
                ' in every other case Send is forced True, so a posted voucher stays posted.
                If Not Users_Check(12) And Not Send Then
                    If Users_Check(37) Then
                        i = MsgBox("هل تريد ترحيل الإيصال ؟", MsgBoxStyle.Question + _
                                   MsgBoxStyle.YesNoCancel, STitle)
                    Else
                        i = MsgBoxResult.No
                    End If

                    If i = MsgBoxResult.Cancel Then
                        Ok = False
                        Close_Net()
                        Exit Sub
                    ElseIf i = MsgBoxResult.Yes Then
                        Send = True
                    Else : Send = False
                    End If
                Else
                    Send = True
                End If

                ' Ok is True at this point because every failing path has already left or gone to
                ' the Else branch.
                If Ok Then
                    SS_Save()
                    Garsarex()
                    Is_Save(21) = True
                    SCode.Focus()
                End If
            Else
                ' Duplicate receipt number: a new one is requested from Read_NumB_ACC_D, and Ok
                ' stays False so the user must save again.
                MsgBox("رقم الإيصال المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                Read_NumB_ACC_D(NoInv, NumB, SNumRec.Text)
                SNumRec.Focus()
                Ok = False
            End If
        End If
        Close_Net()
    End Sub
    '----------------------------------------------------------------------------
    '   Garsarex
    '----------------------------------------------------------------------------
    Private Sub Garsarex()
        ' Applies the permission flags to the controls. New_Edit(21) can be turned off here but is
        ' never turned back on.
        On Error Resume Next
        ' An audited voucher is locked unless permission 29 is held.
        If Audit And Not Users_CheckL(29) Then New_Edit(21) = False

        ' Without permission 0, a voucher older than Users_Text03 days, counting its own date as
        ' day 1, becomes read-only. For example, with 3 days the last editable day is the voucher
        ' date plus 2.
        If Not Users_CheckL(0) And New_Edit(21) And Val(Users_Text03) > 0 Then
            Dim MyDate As Date = SDate.Value
            MyDate = DateAdd("D", Val(Users_Text03) - 1, MyDate)
            If Now.Date > MyDate Then
                New_Edit(21) = False
            End If
        End If

        CmdSave.Enabled = New_Edit(21)
        SP.Visible = Users_CheckL(26)
        CmdPrint.Enabled = Users_CheckL(25)
        EditAC.Enabled = Users_EmpChk(12)
        MoveAC.Enabled = Users_CheckL(153)
        ' The receipt number can be typed only with permission 0.
        SNumRec.ReadOnly = Not Users_CheckL(0)
    End Sub
    '----------------------------------------------------------------------------
    '   CmdPrint Click
    '----------------------------------------------------------------------------
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' Fills a local report database with this voucher, the amount in words and company titles,
        ' then prints it through ClassReportA.
        On Error Resume Next
        '------------------------------------------------------------------------
        Dim Text1 As String = ""
        Dim Text2 As String = ""
        Dim MRec As New ADODB.Recordset

        '------------------------------------------------------------------------
        Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SqlText(SMoney.Text) & "'", "ACC_Y", DS)
        ' Splits the amount at the decimal point. For example, "12.5" gives Text1 "12" and Text2
        ' 0.5 × SolO, which is 50 when SolO is 100.
        If Amount.Text.Contains(".") Then
            Text1 = Amount.Text.Substring(0, Amount.Text.IndexOf(".")) 'Number 1
            Text2 = Val(Amount.Text.Substring(Amount.Text.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)    'Number 2
        Else
            ' Without a decimal point Text2 stays empty, which Val turns into 0.
            Text1 = Val(Amount.Text)
        End If
        '------------------------------------------------------------------------
        Text1 = NumberToArWord(Val(Text1), True)
        Text2 = NumberToArWord(Val(Text2), True)
        '------------------------------------------------------------------------
        If dbTemp.State = 1 Then dbTemp.Close()
        ' The report database is reopened each time and its four tables are emptied, so the report
        ' holds only this voucher.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb", "", "", -1)
        '------------------------------------------------------------------------
        dbTemp.Execute("Delete * From [Temp]")
        dbTemp.Execute("Delete * From [ACC_D]")
        dbTemp.Execute("Delete * From [ACC_E]")
        dbTemp.Execute("Delete * From [Constants]")
        '------------------------------------------------------------------------
        If Open_Rec(dbTemp, MRec, "Select * From [ACC_D]") = 0 Then
            MRec.AddNew()
            MRec.Fields("Date").Value = SDate.Value
            MRec.Fields("NumB").Value = NumB
            MRec.Fields("NumRec").Value = SNumRec.Text
            MRec.Fields("NoInv").Value = NoInv
            MRec.Fields("NoInvE").Value = To_English(NoInv)
            ' The amount is printed on the Maden side for both voucher types.
            MRec.Fields("Maden").Value = Val(Amount.Text)
            MRec.Fields("Money").Value = SMoney.Text
            MRec.Fields("RMoney").Value = RMoney.Text
            MRec.Fields("SolM").Value = Val(SolM.Text)
            MRec.Fields("CodeD").Value = CodeD
            MRec.Fields("NameD").Value = NameD
            MRec.Fields("Note").Value = Notes.Text
            ' The invoice's salesman shown on the form is printed as the user name.
            MRec.Fields("UserName").Value = SalesMan.Text
            MRec.Update()
        End If
        If Open_Rec(dbTemp, MRec, "Select * From [ACC_E]") = 0 Then
            MRec.AddNew()
            MRec.Fields("Money").Value = SMoney.Text
            MRec.Fields("RMoney").Value = RMoney.Text
            MRec.Fields("SolM").Value = Val(SolM.Text)
            MRec.Fields("Code").Value = SCode.Text
            MRec.Fields("Name").Value = SName.Text
            MRec.Fields("Maden").Value = Val(Amount.Text)
            MRec.Fields("Note").Value = Note.Text
            MRec.Fields("SNumInv").Value = SNumInv.Text
            MRec.Fields("SNumDoc").Value = SNumDoc.Text
            If Customer.Text = "" Then
                MRec.Fields("CCode").Value = ""
            Else
                MRec.Fields("CCode").Value = Format(CCode.Value, "dd/MM/yyyy")
            End If
            MRec.Fields("Customer").Value = Customer.Text
            MRec.Fields("NCustomer").Value = NCustomer.Text
            MRec.Fields("Date").Value = SDate.Value
            MRec.Update()
        End If
        If Open_Rec(dbTemp, MRec, "Select * From [Temp]") = 0 Then
            MRec.AddNew()
            MRec.Fields("Total1").Value = Text1
            MRec.Fields("Total2").Value = Text2
            MRec.Fields("Money1").Value = SMoney.Text
            MRec.Fields("Money2").Value = DS.Tables("ACC_Y").Rows(0).Item("PMoney").ToString
            MRec.Update()
        End If
        If Open_Rec(dbTemp, MRec, "Select * From [Constants]") = 0 Then
            MRec.AddNew()
            MRec.Fields("Title1").Value = Users_Title1
            MRec.Fields("Title2").Value = Users_Title2
            MRec.Fields("Title3").Value = Users_Title3
            MRec.Fields("Digits").Value = Users_Digits
            MRec.Update()
        End If
        MRec.Close()
        dbTemp.Close()
        '------------------------------------------------------------------------
        DS.Clear()
        '------------------------------------------------------------------------
        ReportCon.Open()
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_D]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_D")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_E]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_E")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Temp]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Temp")
        ReportCon.Close()
        '------------------------------------------------------------------------
        ClassReportA.Print_Crystal(DataReportSet, 4, False)
        ' Cleared so the next print starts from empty tables.
        DataReportSet.Clear()
    End Sub
    '----------------------------------------------------------------------------
    '   CmdSave Click
    '----------------------------------------------------------------------------
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub
    '----------------------------------------------------------------------------
    '   CmdExit Click
    '----------------------------------------------------------------------------
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' Confirmation is asked only when saving is allowed and permission 3 is set.
        If CmdSave.Enabled And Users_Check(3) Then
            Dim i As Integer = MsgBox(LMessage(17), MsgBoxStyle.Question + _
                                      MsgBoxStyle.YesNoCancel, STitle)
            If i = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                ' Ok is preset so that answering No closes the form. After Yes, a failed S_Save
                ' sets Ok to False and the form stays open.
                Ok = True
                Cursor = Cursors.WaitCursor
                If i = MsgBoxResult.Yes Then
                    S_Save()
                End If
                Cursor = Cursors.Default
                If Ok = True Then Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub
    '----------------------------------------------------------------------------
    '   FrmQNA2 KeyDown
    '----------------------------------------------------------------------------
    Private Sub FrmQNA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F10 and Escape press the Save and Exit buttons through keyboard focus, so the same click
        ' handlers and checks run.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmQNA2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The currency lists must be filled before Fill_Card sets SMoney, so the hidden lists
        ' already hold matching entries.
        Read_Money(SMoney, LRMoney, LSolM)
        ' T_NumRec selects the voucher to open, and 0 opens a new one.
        NumRec = T_NumRec
        Fill_Card(True)
    End Sub

    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' Uses the same index in the hidden lists to show the rate and symbol of the chosen
        ' currency.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' An empty or zero rate is replaced with 1, while typing only once the field is left. The
        ' second TextChanged it raises stops here because the value is then 1.
        If Val(SolM.Text) = 0 And Not SolM.Focused Then SolM.Text = 1
    End Sub

    Private Sub SolM_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.Leave
        ' Leaving the field with an empty or zero rate sets it to 1.
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    Private Sub SNumDoc_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SNumDoc.SelectedIndexChanged
        On Error Resume Next
        ' Copies the chosen invoice's date, net value, type, currency and salesman from the hidden
        ' lists at the same index. A typed number that is not in the list gives no selection.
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

    Private Sub SNumInv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SNumInv.SelectedIndexChanged
        ' Customer, customer number and cheque date can be edited only for the cheque method.
        If SNumInv.Text = " Cheques" Then
            Customer.Enabled = True
            NCustomer.Enabled = True
            CCode.Enabled = True
        Else
            Customer.Enabled = False
            NCustomer.Enabled = False
            CCode.Enabled = False
        End If
    End Sub

    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        ' Every edit of the code looks up the account. A hit loads its number, name and invoices,
        ' and a miss or an empty code clears them and sets NumCode to 0.
        On Error Resume Next
        If SCode.Text <> "" Then
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                ' Mos is kept for Label10's menu check.
                Mos = DS.Tables("ACC_A").Rows(0).Item("Mos").ToString
                NumCode = Val(DS.Tables("ACC_A").Rows(0).Item("Number").ToString)
                ' Setting the name raises SName_TextChanged, which does nothing here because the
                ' code is not empty.
                SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                Read_SNumDoc()
            Else
                SNumDoc.Items.Clear()
                NumDoc.Items.Clear()
                LDateI.Items.Clear()
                LSolNet.Items.Clear()
                LNoInv.Items.Clear()
                LSalesMan.Items.Clear()
                LMoney.Items.Clear()
                SNumDoc.Text = ""
                NoInvI.Text = ""
                DateI.Text = ""
                SolNet.Text = ""
                SalesMan.Text = ""
                MoneyI.Text = ""
                SName.Text = ""
                NumCode = 0
                NumDoc.Text = 0
            End If
            DS.Tables("ACC_A").Clear()
        Else
            SNumDoc.Items.Clear()
            NumDoc.Items.Clear()
            LDateI.Items.Clear()
            LSolNet.Items.Clear()
            LNoInv.Items.Clear()
            LSalesMan.Items.Clear()
            LMoney.Items.Clear()
            SNumDoc.Text = ""
            NoInvI.Text = ""
            DateI.Text = ""
            SolNet.Text = ""
            SalesMan.Text = ""
            MoneyI.Text = ""
            SName.Text = ""
            NumCode = 0
            NumDoc.Text = 0
        End If
    End Sub

    Private Sub SName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        ' Reverse lookup by exact name, run only while the code box is empty. Setting SCode then
        ' triggers the code lookup, which loads the invoices.
        On Error Resume Next
        '----------------------------------------------------------------------------
        If SName.Text <> "" And SCode.Text = "" Then
            Dim DS As New DataSet

            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & SqlText(SName.Text) & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                SCode.Text = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                SNumDoc.Items.Clear()
                NumDoc.Items.Clear()
                LDateI.Items.Clear()
                LSolNet.Items.Clear()
                LNoInv.Items.Clear()
                LSalesMan.Items.Clear()
                LMoney.Items.Clear()
                SNumDoc.Text = ""
                NoInvI.Text = ""
                DateI.Text = ""
                SolNet.Text = ""
                SalesMan.Text = ""
                MoneyI.Text = ""
                NumCode = 0
                NumDoc.Text = 0
            End If
            DS.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Enter acts as Tab in these fields.
    ''' </summary>
    Private Sub SNumRec_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SolM.KeyDown, SNumRec.KeyDown, _
    RMoney.KeyDown, SMoney.KeyDown, SDate.KeyDown, CCode.KeyDown, SP.KeyDown, NCustomer.KeyDown, _
    Customer.KeyDown, Amount.KeyDown, SNumDoc.KeyDown, SNumInv.KeyDown, Note.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' With an account chosen, Enter moves on. F4, or Enter while no account is chosen, opens
        ' the picker when permission 11 is held, passing the current code and name in tCode and
        ' tName.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_EmpChk(11) Then
            Dim FrmALA As New FrmALA2
            tCode = SCode.Text
            tName = SName.Text
            i = FrmALA.ShowDialog(Me)
            ' Either OK or Yes copies the code from column 1 of the chosen row.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                ' Writing the picked code into SCode runs the code lookup, which sets NumCode, the
                ' name and the invoice list.
                SCode.Text = FrmALA.DG(1, FrmALA.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_EmpChk(11) Then
            Dim FrmALA As New FrmALA2
            tCode = SCode.Text
            tName = SName.Text
            i = FrmALA.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                SCode.Text = FrmALA.DG(1, FrmALA.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    Private Sub SNumRec_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SNumRec.KeyPress, RMoney.KeyPress, _
    SName.KeyPress, Customer.KeyPress, Note.KeyPress, Notes.KeyPress
        ' Single quotes are blocked in these free-text boxes.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, NCustomer.KeyPress
        ' Accepts only backspace, minus and digits.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, Amount.KeyPress
        ' Also accepts the decimal point, for amounts and rates.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    Private Sub Label10_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label10.MouseDown
        ' Works only when an account is chosen and its Mos value is 1. The menu opens on a right
        ' click, but any button passes the account through T_NumRec and tCode.
        If NumCode = 0 Or Mos <> 1 Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Right Then
            PopMnu.Show(MousePosition.X, MousePosition.Y)
        End If
        T_NumRec = NumCode
        tCode = SCode.Text
    End Sub

    '----------------------------------------------------------------------------
    '   Edit AC Click
    '----------------------------------------------------------------------------
    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim FrmANA As New FrmANA2

        ' The edit permission for form 1 is copied from employee check 12 before FrmANA2 opens.
        ' Permission 10 decides whether it opens modeless or modal.
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then
            FrmANA.Show(Me)
        Else
            FrmANA.ShowDialog(Me)
        End If
    End Sub
    '----------------------------------------------------------------------------
    '   Move AC Click
    '----------------------------------------------------------------------------
    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim FrmIAA As New FrmIAA2
        ' Permission 10 chooses a modeless or a modal window.
        If Users_Check(10) Then
            FrmIAA.Show(Me)
        Else
            FrmIAA.ShowDialog(Me)
        End If
    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        ' Only for a saved voucher. Its number and date are passed through tNumInv and F_Date,
        ' with CardG_SP set to False.
        If NumRec = 0 Then Exit Sub
        Dim FrmSEA As New FrmSEA3
        tNumInv = NumRec
        F_Date = SDate.Value
        CardG_SP = False
        FrmSEA.ShowDialog(Me)
    End Sub
End Class
