''' <summary>
''' Edits one receipt or payment voucher, stored as an ACC_D header plus a single ACC_E line,
''' identified by NumRec (0 for a card not yet saved). Load and CmdNew fill the controls through
''' Fill_Card. Save, New and Exit all reach S_Save, which checks the account and the voucher number,
''' settles the posting choice in Send, and calls SS_Save to write the records and, when posted,
''' apply balance changes through Make_HR. The fields Ok, Send, NumRec and NumCode, together with
''' the shared DS, carry state between these steps: Ok reports a save's outcome back to the button
''' that started it, and DS is cleared after use so a later Rows(0) sees the new query's row. Majed
''' recomputes the button permissions after each fill and save.
''' </summary>
Public Class FrmQNA1
    '========================= (Define Variables) ========================'
    Dim DS As New DataSet
    ''' <summary>
    ''' Account code of the cash, bank or cheque side of the voucher; NameD holds its name. SS_Save
    ''' picks the pair from the Users_ settings by SNumInv, and Fill_Card loads the stored pair.
    ''' </summary>
    Dim CodeD As String
    Dim NameD As String
    ''' <summary>
    ''' Outcome flag of the save path. Is_Older sets it from the duplicate-number check, SS_Save
    ''' clears it on error, and CmdNew and CmdExit read it after S_Save to decide whether to go on.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Whether the voucher is posted. It drives both the reversal and the posting in SS_Save; once
    ''' it is true, S_Save keeps it true without asking again.
    ''' </summary>
    Dim Send As Boolean
    ''' <summary>
    ''' Loaded from the stored record; Majed uses it to lock editing unless Users_CheckL(40) is set.
    ''' SS_Save writes Audit back as false on every save.
    ''' </summary>
    Dim Audit As Boolean
    ''' <summary>
    ''' Number of the ACC_D header being edited. 0 means a new voucher, and SS_Save then allocates a
    ''' record and stores its Number here.
    ''' </summary>
    Dim NumRec As Integer
    ''' <summary>
    ''' Number of the ACC_A account typed in SCode, set by SCode_TextChanged. 0 means no valid
    ''' account, which blocks saving and makes Enter in SCode open the account picker.
    ''' </summary>
    Dim NumCode As Integer
    ''' <summary>
    ''' Shared scratch integer, used for message box results and for the sequence number passed
    ''' through Read_NumB_ACC_D.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Read from the chosen account's ACC_A row; Label10_MouseDown acts only when it equals 1.
    ''' </summary>
    Dim Mos As Integer
    ''' <summary>
    ''' Hidden list, never shown, that Read_Money fills in the same order as SMoney with each
    ''' currency's RMoney text; LSolM holds each currency's SolM the same way, so a single index
    ''' picks matching entries in all three.
    ''' </summary>
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox
    '=============================================== (Escape text for SQL)
    Private Function Sql_Text(ByVal Value As String) As String
        ' Doubles each apostrophe so the value can sit inside a quoted SQL literal; for example,
        ' it's becomes it''s.
        Sql_Text = Replace(Value, "'", "''")
        ' MySQL also treats a backslash as an escape inside string literals, so it is doubled
        ' there too (a\b becomes a\\b); other database types keep backslashes unchanged.
        If DatabaseType = DBType.MySQL Then Sql_Text = Replace(Sql_Text, "\", "\\")
    End Function
    '=================== (Define and Fill the Card Form) =================='
    Private Sub Fill_Card(ByVal MR As Boolean)
        ' Errors are skipped line by line, so a missing or unconvertible column leaves that
        ' control at the default set above instead of aborting the whole fill.
        On Error Resume Next
        ' When MR is true, currency, voucher type, account and numbering are reset to the user's
        ' defaults. CmdNew passes Not Users_Check(24), so with that check on, the previous
        ' voucher's choices carry over to the new card.
        If MR Then
            SolM.Text = Users_SolM1   '======================= (Set the Defauls Values)
            NoInv.Text = tNoInv
            NumCode = 0
            SCode.Text = "" : SName.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
        End If
        NCustomer.Text = 0

        CCode.Value = Now.Date

        SP.Checked = False

        NameD = ""
        Send = False

        Note.Text = "" : Notes.Text = "" : Customer.Text = ""

        SDate.Value = Now.Date

        SNumInv.Text = "Cash"
        CodeD = ""

        Audit = False

        SNumRec.Text = ""

        Amount.Text = 0
        '============================================== (Make query,fill the dataset)
        Err.Clear()
        ' For a new card NumRec is 0, so the query finds no row and the Else branch sets up
        ' numbering. Err is cleared first so the check below reflects only this read.
        Read_To_DataSet("SELECT * FROM [ACC_D_E] Where [Number] = " & NumRec, "ACC_D_E", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_D_E").Rows.Count > 0 Then    '============= (There's Older)

            CodeD = DS.Tables("ACC_D_E").Rows(0).Item("CodeD").ToString
            NameD = DS.Tables("ACC_D_E").Rows(0).Item("NameD").ToString

            NumB.Text = DS.Tables("ACC_D_E").Rows(0).Item("NumB").ToString
            SNumRec.Text = DS.Tables("ACC_D_E").Rows(0).Item("NumRec").ToString
            SDate.Value = CDate(DS.Tables("ACC_D_E").Rows(0).Item("Date").ToString)

            ' SMoney is assigned before RMoney and SolM because changing it can raise
            ' SMoney_SelectedIndexChanged, which copies the currency's default RMoney and SolM;
            ' assigning the stored values afterwards keeps the rate that was saved.
            SMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("Money").ToString
            RMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("ACC_D_E").Rows(0).Item("SolM").ToString

            ' Setting Text on the hidden lists selects their matching entries, keeping them
            ' aligned with the stored currency.
            LRMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("RMoney").ToString
            LSolM.Text = DS.Tables("ACC_D_E").Rows(0).Item("SolM").ToString

            NoInv.Text = DS.Tables("ACC_D_E").Rows(0).Item("NoInv").ToString

            Notes.Text = DS.Tables("ACC_D_E").Rows(0).Item("Note").ToString
            Note.Text = DS.Tables("ACC_D_E").Rows(0).Item("E_Note").ToString

            ' SS_Save writes the amount to only one of Maden and Daen on the header and 0 to the
            ' other, so the sum yields the amount for either voucher type; for example, a payment
            ' stored as Daen 150 and Maden 0 shows 150.
            Amount.Text = Val(DS.Tables("ACC_D_E").Rows(0).Item("Maden").ToString) + Val(DS.Tables("ACC_D_E").Rows(0).Item("Daen").ToString)

            SP.Checked = CBool(DS.Tables("ACC_D_E").Rows(0).Item("SP").ToString)

            Audit = CBool(DS.Tables("ACC_D_E").Rows(0).Item("Audit").ToString)
            Send = CBool(DS.Tables("ACC_D_E").Rows(0).Item("Send").ToString)
            ' CCode is stored as text: empty when no cheque customer was given, otherwise
            ' dd/MM/yyyy as written by SS_Save. Empty text falls back to the voucher date;
            ' otherwise an exact invariant parse is tried first, and Convert.ToDateTime, which
            ' follows the current culture, handles any other format.
            If DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString = "" Then
                CCode.Value = CDate(DS.Tables("ACC_D_E").Rows(0).Item("Date").ToString)
            Else
                Dim CD As Date
                If Date.TryParseExact(DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, CD) Then CCode.Value = CD Else CCode.Value = Convert.ToDateTime(DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString)
            End If
            Customer.Text = DS.Tables("ACC_D_E").Rows(0).Item("Customer").ToString
            NCustomer.Text = DS.Tables("ACC_D_E").Rows(0).Item("NCustomer").ToString

            SCode.Text = DS.Tables("ACC_D_E").Rows(0).Item("E_Code").ToString
            SName.Text = DS.Tables("ACC_D_E").Rows(0).Item("Name").ToString

            NumCode = CInt(DS.Tables("ACC_D_E").Rows(0).Item("NumCode").ToString)

            SNumInv.Text = DS.Tables("ACC_D_E").Rows(0).Item("SNumInv").ToString

            ' The caption shows the voucher type and the user who last saved the record.
            Me.Text = NoInv.Text & " / " & DS.Tables("ACC_D_E").Rows(0).Item("UserName").ToString
        Else         '================================= ( / There's no Older ( New Card 
            ' For a new card, the next sequence number for this voucher type comes back through i
            ' and is shown in NumB, and the caption marks the card as new.
            Read_NumB_ACC_D(NoInv.Text, i, SNumRec.Text)
            NumB.Text = i
            Me.Text = NoInv.Text & " / " & Users_UserName & " - جديد"
        End If
        ' Clears the rows so the next Read_To_DataSet on the shared DS does not find this record
        ' still sitting at index 0.
        DS.Clear()
        ' Majed runs last because the Audit flag and SDate just loaded decide whether saving is
        ' allowed.
        Majed()
    End Sub
    '=============================================== (Is Older)
    Private Sub Is_Older()
        ' Sets Ok to say whether SNumRec may be used. It is true when no Code 2 header with this
        ' NoInv and NumRec exists, or when the header found is the record being edited; it is
        ' false when another record holds the number or any step fails.
        On Error Resume Next
        ' The three branches run the same query against the connection for the active DatabaseType
        ' (MySQL without brackets); only the first matching row is compared with NumRec.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_D] Where [Code] = 2 And [NoInv] = '" & NoInv.Text & "' And [NumRec] = '" & Sql_Text(SNumRec.Text) & "'"
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            ElseIf GDR("Number") = NumRec Then
                Ok = True
            ElseIf GDR("Number") <> NumRec Then
                Ok = False
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "Select [Number] From [ACC_D] Where [Code] = 2 And [NoInv] = '" & NoInv.Text & "' And [NumRec] = '" & Sql_Text(SNumRec.Text) & "'"
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            ElseIf AccessDR("Number") = NumRec Then
                Ok = True
            ElseIf AccessDR("Number") <> NumRec Then
                Ok = False
            End If

            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number From ACC_D Where Code = 2 And NoInv = '" & NoInv.Text & "' And NumRec = '" & Sql_Text(SNumRec.Text) & "'"
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            ElseIf MyDR("Number") = NumRec Then
                Ok = True
            ElseIf MyDR("Number") <> NumRec Then
                Ok = False
            End If
            MyDR.Close()
        End If
        ' Under Resume Next a failed read could leave Ok at its previous value, so any error
        ' forces Ok to false and blocks the save.
        If Err.Number <> 0 Then Ok = False
    End Sub
    '================================================= (Save the Edit in The Form)
    Private Sub SS_Save()
        ' Any error jumps to SS_Save_Err, which reports it and clears Ok so callers do not treat
        ' the voucher as saved; steps already completed before the error are not rolled back here.
        On Error GoTo SS_Save_Err
        Me.Cursor = Cursors.WaitCursor
        Dim tSend, tDate As String
        Dim j As Integer

        'Modify The Older Invoices ... IF EXISTED -
        If NumRec > 0 Then  '====================================== Invoice SAVED Before
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumRec, "ACC_D", DS)
            ' Posting state is read from the stored header rather than from Send, because S_Save
            ' may already have changed Send for this save.
            If CBool(DS.Tables("ACC_D").Rows(0).Item("Send").ToString) Then     '============== Send Record
                Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumRec, "ACC_E", DS)
                For j = 0 To DS.Tables("ACC_E").Rows.Count - 1
                    ' The reversal mirrors the posting below with negated amounts. A receipt line
                    ' holds its amount in Daen and takes the Else branch: -amount with False for
                    ' the line's account and True for CodeD, undoing the receipt posting's True
                    ' for CodeD and False for SCode. A payment line holds its amount in Maden and
                    ' takes this branch.
                    If Val(DS.Tables("ACC_E").Rows(j).Item("Maden").ToString) <> 0 Then
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(j).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), DS.Tables("ACC_E").Rows(j).Item("Money").ToString, True, DS.Tables("ACC_E").Rows(j).Item("Code").ToString, CInt(DS.Tables("ACC_E").Rows(j).Item("Number").ToString), CDate(DS.Tables("ACC_E").Rows(j).Item("Date").ToString))
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(j).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), DS.Tables("ACC_E").Rows(j).Item("Money").ToString, False, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, CInt(DS.Tables("ACC_E").Rows(j).Item("Number").ToString), CDate(DS.Tables("ACC_E").Rows(j).Item("Date").ToString))
                    Else
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(j).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), DS.Tables("ACC_E").Rows(j).Item("Money").ToString, False, DS.Tables("ACC_E").Rows(j).Item("Code").ToString, CInt(DS.Tables("ACC_E").Rows(j).Item("Number").ToString), CDate(DS.Tables("ACC_E").Rows(j).Item("Date").ToString))
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(j).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(j).Item("SolM").ToString), DS.Tables("ACC_E").Rows(j).Item("Money").ToString, True, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, CInt(DS.Tables("ACC_E").Rows(j).Item("Number").ToString), CDate(DS.Tables("ACC_E").Rows(j).Item("Date").ToString))
                    End If
                Next j
                DS.Tables("ACC_E").Clear()
            End If
            ' The header row is kept and later overwritten by Data_UpDate, while every line of
            ' this voucher is deleted and a single new line is inserted below.
            DS.Clear()
            Data_Delete("ACC_E", " Where [Number] = " & NumRec)
        End If

        ' A new voucher gets its sequence number now (an empty SNumRec is passed) and an empty
        ' ACC_D row from Add_Rec_Empty, whose returned Number becomes NumRec for the update and
        ' insert below.
        If NumRec = 0 Then
            Read_NumB_ACC_D(NoInv.Text, i, "")
            NumB.Text = i
            NumRec = Add_Rec_Empty(12, "ACC_D")
        End If
        '============================================================================ (Add New Records)

        '============================================================ (NameD)
        Select Case SNumInv.Text
            ' The case texts must match the SNumInv items exactly, including the leading space in
            ' " Cheques"; any other text leaves CodeD and NameD as they were loaded. Cash and Bank
            ' also clear the cheque customer fields so none are stored.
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
        '============================================================ (CCode)
        If Customer.Text = "" Then
            ' With no customer, CCode is stored empty, which Fill_Card turns back into the voucher
            ' date.
            tDate = ""
        Else
            tDate = Format(CCode.Value, "dd/MM/yyyy")
        End If

        ' tSend first holds the label stored in SSend, with its English form in SSendE through
        ' To_English.
        If Send Then
            tSend = "مرحل"
        Else
            tSend = "غير مرحل"
        End If

        ' On the header, a receipt puts the amount in Maden with a positive Betwen, and a payment
        ' puts it in Daen with a negative Betwen. For an amount of 150, a receipt stores Maden
        ' 150, Daen 0, Betwen 150; a payment stores Daen 150, Maden 0, Betwen -150.
        If NoInv.Text = "إيصال قبض" Then
            '================================================================== (Save The acc_D Record)
            Data_UpDate("ACC_D", "[NoInv] = 'إيصال قبض', [NoInvE] = 'Receipt Voucher', [NumB] = " & NumB.Text & ", [Code] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & Sql_Text(SNumRec.Text) & "', [Maden] = " & Val(Amount.Text) & ", [Daen] = 0, [Betwen] = " & Val(Amount.Text) & ", [Money] = '" & Sql_Text(SMoney.Text) & "', [RMoney] = '" & Sql_Text(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [CodeD] = '" & Sql_Text(CodeD) & "', [NameD] = '" & Sql_Text(NameD) & "', [Note] = '" & Sql_Text(Notes.Text) & "', [SP] = " & Change_To_String(SP.Checked) & ", [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & tSend & "', [SSendE] = '" & To_English(tSend) & "', [UserName] = '" & Sql_Text(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

            ' tSend is reused to carry the voucher type text into the line's SNumInv column.
            tSend = SNumInv.Text
            '=================================================================== (Save The acc_E Record)
            Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & Sql_Text(SMoney.Text) & "', '" & Sql_Text(RMoney.Text) & "', " & Val(SolM.Text) & ", " & NumCode & ", '" & Sql_Text(SCode.Text) & "', '" & Sql_Text(SName.Text) & "', 0, " & Val(Amount.Text) & ", '" & Sql_Text(Note.Text) & "', " & Change_To_String(False) & ", '" & tSend & "', 0, '', 0, 0, " & Val(NCustomer.Text) & ", '" & tDate & "', '" & Sql_Text(Customer.Text) & "', '" & Format(SDate.Value, S_Date) & "'")

        ElseIf NoInv.Text = "إيصال دفع" Then
            '================================================================== (Save The acc_D Record)
            Data_UpDate("ACC_D", "[NoInv] = 'إيصال دفع', [NoInvE] = 'Payment Voucher', [NumB] = " & NumB.Text & ", [Code] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & Sql_Text(SNumRec.Text) & "', [Daen] = " & Val(Amount.Text) & ", [Maden] = 0, [Betwen] = " & -Val(Amount.Text) & ", [Money] = '" & Sql_Text(SMoney.Text) & "', [RMoney] = '" & Sql_Text(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [CodeD] = '" & Sql_Text(CodeD) & "', [NameD] = '" & Sql_Text(NameD) & "', [Note] = '" & Sql_Text(Notes.Text) & "', [SP] = " & Change_To_String(SP.Checked) & ", [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & tSend & "', [SSendE] = '" & To_English(tSend) & "', [UserName] = '" & Sql_Text(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

            ' The column list names Daen before Maden while the values keep the receipt's order,
            ' so a payment line gets Daen 0 and Maden equal to the amount, the reverse of a
            ' receipt line.
            tSend = SNumInv.Text
            '=================================================================== (Save The acc_E Record)
            Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Daen], [Maden], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & Sql_Text(SMoney.Text) & "', '" & Sql_Text(RMoney.Text) & "', " & Val(SolM.Text) & ", " & NumCode & ", '" & Sql_Text(SCode.Text) & "', '" & Sql_Text(SName.Text) & "', 0, " & Val(Amount.Text) & ", '" & Sql_Text(Note.Text) & "', " & Change_To_String(False) & ", '" & tSend & "', 0, '', 0, 0, " & Val(NCustomer.Text) & ", '" & tDate & "', '" & Sql_Text(Customer.Text) & "', '" & Format(SDate.Value, S_Date) & "'")

        End If

        ' Posting: a receipt calls Make_HR with True for CodeD and False for SCode, and a payment
        ' swaps the flags. A negative result from the account-side call shows a warning naming
        ' that account, but the save still completes.
        If Send = True Then
            tSend = Format(SDate.Value, S_Date)
            If NoInv.Text = "إيصال قبض" Then
                Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, True, CodeD, NumRec, SDate.Value)
                If Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, False, SCode.Text, NumRec, SDate.Value) < 0 Then MsgBox("تجاوز الحساب " & SCode.Text & " - " & SName.Text & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
            ElseIf NoInv.Text = "إيصال دفع" Then
                Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, False, CodeD, NumRec, SDate.Value)
                If Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, True, SCode.Text, NumRec, SDate.Value) < 0 Then MsgBox("تجاوز الحساب " & SCode.Text & " - " & SName.Text & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
            End If
        End If

        Me.Cursor = Cursors.Default
        ' Once saved, the caption drops the new-card marker.
        Me.Text = NoInv.Text & " / " & Users_UserName
        Exit Sub
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
    '================================================= (Save the Edit in The Form)
    Private Sub S_Save()
        ' Open_Net and Close_Net bracket the whole save, and each exit path below, including
        ' Cancel, calls Close_Net.
        On Error Resume Next
        Open_Net()

        ' A NumCode of 0 means SCode did not resolve to an ACC_A account, so nothing is written.
        If NumCode = 0 Then
            MsgBox("لا تستطيع الحفظ والترحيل دون إدخال الحساب", MsgBoxStyle.Exclamation, STitle)
            SCode.Focus()
            Ok = False
        Else
            ' A blank voucher number skips the duplicate check; otherwise Is_Older decides Ok.
            If Trim(SNumRec.Text) = "" Then
                Ok = True
            Else
                Is_Older()
            End If
            If Ok Then
                ' If Users_Check(12) is on or the voucher is already posted, Send becomes true
                ' without asking. Otherwise the user is asked only when Users_Check(37) allows it,
                ' and the voucher stays unposted when not asked. Cancel aborts the save with Ok
                ' false.
                If Not Users_Check(12) And Not Send Then
                    If Users_Check(37) Then
                        i = MsgBox("هل تريد ترحيل الإيصال ؟", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
                    Else
                        i = MsgBoxResult.No
                    End If
                    If i = MsgBoxResult.Cancel Then
                        Ok = False
                        Close_Net()
                        Exit Sub
                    ElseIf i = MsgBoxResult.Yes Then
                        Send = True
                    Else
                        Send = False
                    End If
                Else
                    Send = True
                End If

                If Ok Then
                    SS_Save()
                    ' Permissions are recomputed after the write, and Is_Save(12) is set only when
                    ' SS_Save kept Ok true.
                    Majed()
                    If Ok Then Is_Save(12) = True
                    SNumRec.Focus()
                End If
            Else
                ' When the number is taken, Read_NumB_ACC_D is called with the current SNumRec and
                ' its result goes to NumB; nothing is saved, and the user has to save again.
                MsgBox("رقم الإيصال المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                Read_NumB_ACC_D(NoInv.Text, i, SNumRec.Text)
                NumB.Text = i
                SNumRec.Focus()
                Ok = False
            End If
        End If

        Close_Net()
    End Sub
    '=============================================== (Set the buttons' permission)
    Private Sub Majed()
        On Error Resume Next
        If Audit And Not Users_CheckL(40) Then New_Edit(12) = False     '============= (Make the form unwritten)
        ' Unless Users_CheckL(0) is set, saving is disabled once today passes SDate plus
        ' Users_Text03 minus 1 days. With a value of 3, a voucher dated day D is editable on D,
        ' D+1 and D+2 and locked from D+3; a value of 0 or blank sets no limit.
        If Not Users_CheckL(0) And New_Edit(12) Then                    '============= (Check The Edit Time)
            If Val(Users_Text03) > 0 Then
                Dim tDate As Date = SDate.Value
                tDate = DateAdd("D", Val(Users_Text03) - 1, tDate)
                If Now.Date > tDate Then New_Edit(12) = False
            End If
        End If

        CmdNew.Enabled = Users_CheckL(33)           '=============== (New)
        CmdPrint.Enabled = Users_CheckL(35)         '=============== (Print)
        ' New_Edit(12) is only cleared in this method and is set back to true by CmdNew, so the
        ' save button follows the last fill or save.
        CmdSave.Enabled = New_Edit(12)

        SP.Visible = Users_CheckL(36)

        EditAC.Enabled = Users_EmpChk(12)           '=============== (Edit Account)
        MoveAC.Enabled = Users_CheckL(153)           '=============== (Account Movement)

        ' Only Users_CheckL(0) lets the user type the voucher number; other users keep the number
        ' that Fill_Card loaded or assigned.
        SNumRec.ReadOnly = Not Users_CheckL(0)      '=============== (Number)
    End Sub
    '================================================== (Print Current Account Card)
    Private Sub CmdPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdPrint.Click
        ' Converts the amount to words, rewrites the Access report tables with this voucher, loads
        ' them into DataReportSet and prints.
        On Error Resume Next
        Dim money1, money2 As String
        Dim tRecordset As New ADODB.Recordset

        money1 = "" : money2 = ""

        ' The currency's ACC_Y row supplies SolO to scale the fraction and PMoney for the Temp
        ' record; DS is cleared only after Temp is written, because the Temp block still reads
        ' this row.
        Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & Sql_Text(SMoney.Text) & "'", "ACC_Y", DS)

        ' For an amount of 12.5 with SolO 100, money1 becomes "12" and money2 becomes Val(".5") ×
        ' 100 = 50, and each is then turned into words; without a decimal point, money2 stays
        ' empty and converts as 0.
        If Amount.Text.Contains(".") Then
            money1 = Amount.Text.Substring(0, Amount.Text.IndexOf("."))
            money2 = Val(Amount.Text.Substring(Amount.Text.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
        Else : money1 = Val(Amount.Text)
        End If
        money1 = NumberToArWord(Val(money1), True)
        money2 = NumberToArWord(Val(money2), True)

        ' A State of 1 means the ADODB connection is open, so it is closed before being reopened
        ' on the report file.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")

        ' All four report tables are emptied so the printout holds only this voucher's rows.
        dbTemp.Execute("Delete * From [Temp]")
        dbTemp.Execute("Delete * From [ACC_D]")
        dbTemp.Execute("Delete * From [ACC_E]")
        dbTemp.Execute("Delete * From [Constants]")

        ' Each table gets one record only when Open_Rec returns 0; the same recordset object is
        ' reopened for each table in turn.
        If Open_Rec(dbTemp, tRecordset, "Select * From [ACC_D]") = 0 Then
            tRecordset.AddNew()
            tRecordset.Fields("Date").Value = SDate.Value
            tRecordset.Fields("NumB").Value = NumB.Text
            tRecordset.Fields("NumRec").Value = SNumRec.Text
            tRecordset.Fields("NoInv").Value = NoInv.Text
            tRecordset.Fields("NoInvE").Value = To_English(NoInv.Text)
            tRecordset.Fields("Maden").Value = Val(Amount.Text)
            tRecordset.Fields("Money").Value = SMoney.Text
            tRecordset.Fields("RMoney").Value = RMoney.Text
            tRecordset.Fields("SolM").Value = Val(SolM.Text)
            tRecordset.Fields("CodeD").Value = CodeD
            tRecordset.Fields("NameD").Value = NameD
            tRecordset.Fields("Note").Value = Notes.Text
            tRecordset.Update()
        End If

        ' The printed line carries the amount in Maden for both voucher types, and CCode is
        ' formatted the same way SS_Save stores it.
        If Open_Rec(dbTemp, tRecordset, "Select * From [ACC_E]") = 0 Then
            tRecordset.AddNew()
            tRecordset.Fields("Money").Value = SMoney.Text
            tRecordset.Fields("RMoney").Value = RMoney.Text
            tRecordset.Fields("SolM").Value = Val(SolM.Text)
            tRecordset.Fields("Code").Value = SCode.Text
            tRecordset.Fields("Name").Value = SName.Text
            tRecordset.Fields("Maden").Value = Val(Amount.Text)
            tRecordset.Fields("Note").Value = Note.Text
            tRecordset.Fields("SNumInv").Value = SNumInv.Text
            If Customer.Text = "" Then
                tRecordset.Fields("CCode").Value = ""
            Else
                tRecordset.Fields("CCode").Value = Format(CCode.Value, "dd/MM/yyyy")
            End If
            tRecordset.Fields("Customer").Value = Customer.Text
            tRecordset.Fields("NCustomer").Value = NCustomer.Text
            tRecordset.Fields("Date").Value = SDate.Value

            tRecordset.Update()
        End If

        ' Temp carries the amount in words and the currency texts used by the report.
        If Open_Rec(dbTemp, tRecordset, "Select * From [Temp]") = 0 Then
            tRecordset.AddNew()
            tRecordset.Fields("Total1").Value = money1
            tRecordset.Fields("Total2").Value = money2
            tRecordset.Fields("Money1").Value = SMoney.Text
            tRecordset.Fields("Money2").Value = DS.Tables("ACC_Y").Rows(0).Item("PMoney").ToString
            tRecordset.Update()
        End If

        ' Constants receives the user's title lines and Digits setting.
        If Open_Rec(dbTemp, tRecordset, "Select * From [Constants]") = 0 Then
            tRecordset.AddNew()
            tRecordset.Fields("Title1").Value = Users_Title1
            tRecordset.Fields("Title2").Value = Users_Title2
            tRecordset.Fields("Title3").Value = Users_Title3
            tRecordset.Fields("Digits").Value = Users_Digits
            tRecordset.Update()
        End If

        tRecordset.Close()
        dbTemp.Close()

        DS.Clear()

        ReportCon.Open()

        '=============================================== (Open and Fill the dataset)
        '-------------------------------------------------- (ACC_D)
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_D]", ReportCon)
        ' ACC_D, ACC_E and Temp are read back through ReportCon into DataReportSet tables of the
        ' same names.
        DataReportAdapter.Fill(DataReportSet, "ACC_D")
        '-------------------------------------------------- (ACC_E)
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [ACC_E]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_E")
        '------------------------------------------------ (Temp)
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Temp]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Temp")

        ReportCon.Close()

        ' After Print_Crystal receives the filled set, DataReportSet is cleared so the next print
        ' starts empty.
        ClassReportA.Print_Crystal(DataReportSet, 4, False)

        DataReportSet.Clear()
    End Sub

    '========================================================== (New Invoice)
    Private Sub CmdNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdNew.Click
        Dim i As Integer
        ' Ok starts true so the card resets when no prompt appears or the user answers No; a
        ' failed S_Save clears it and keeps the current card on screen.
        Ok = True
        ' The save prompt appears only when saving is allowed and Users_Check(0) is on.
        If CmdSave.Enabled And Users_Check(0) Then
            i = MsgBox(LMessage(18), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If i = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Me.Cursor = Cursors.WaitCursor
                If i = MsgBoxResult.Yes Then
                    S_Save()
                End If
            End If
        End If
        If Ok Then
            New_Edit(12) = True
            ' Setting NumRec to 0 makes Fill_Card treat the card as new and assign a fresh
            ' sequence number.
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            SNumRec.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    '============================================== (Save The Invoice)
    Private Sub CmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub
    '==================================================== (Close Window)
    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdExit.Click
        Dim i As Integer
        ' Same pattern as CmdNew, using Users_Check(3) and LMessage(17): the form closes only if
        ' no save was attempted or the save left Ok true.
        If CmdSave.Enabled And Users_Check(3) Then
            i = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
            If i = MsgBoxResult.Cancel Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If i = MsgBoxResult.Yes Then
                    S_Save()
                End If
                Me.Cursor = Cursors.Default
                If Ok Then Close()
            End If
        Else
            Close()
        End If
    End Sub
    '============================================= (Form Hot Keys)
    Private Sub FrmQNA1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Each hot key focuses its button and sends Enter, so the action runs through the normal
        ' click handler; F9 and F10 act only while their buttons are enabled.
        If e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.Escape Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    '====================================================== (Load Event ----- )
    Private Sub FrmQNA1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read_Money fills SMoney and the two hidden lists in the same order. T_NumRec, set by the
        ' caller beforehand, selects the voucher to show, with 0 meaning a new card.
        Read_Money(SMoney, LRMoney, LSolM)
        NumRec = T_NumRec
        Call Fill_Card(True)
    End Sub

    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' Because all three lists share one order, a single index picks the matching RMoney text
        ' and SolM for the chosen currency.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex

        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' Keeps SolM non-zero when code changes it. While the user is typing, a temporary 0 or
        ' blank is allowed, and SolM_Leave corrects it afterwards.
        If Val(SolM.Text) = 0 And Not SolM.Focused Then SolM.Text = 1
    End Sub

    Private Sub SolM_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.Leave
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    Private Sub Amount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Amount.TextChanged
        On Error Resume Next
        ' Label9 shows the amount in words: the whole part, then the fraction times the currency's
        ' SolO; for example, 12.5 with SolO 100 reads as 12 and then 50.
        If Amount.Text.Contains(".") Then
            Label9.Text = NumberToArWord(Val(Amount.Text.Substring(0, Amount.Text.IndexOf("."))), True) & " , "
            Read_To_DataSet_P("SELECT * FROM [ACC_Y] Where [Money] = @P0", "ACC_Y", DS, SMoney.Text)
            Label9.Text = Label9.Text & NumberToArWord(Val(Amount.Text.Substring(Amount.Text.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString), True)
        Else : Label9.Text = NumberToArWord(Val(Amount.Text), True)
        End If
        ' NCustomer follows the whole part of the amount; for example, 250.75 gives 250.
        NCustomer.Text = Int(Val(Amount.Text))
    End Sub

    Private Sub SNumInv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SNumInv.SelectedIndexChanged
        ' This uses the same " Cheques" text as SS_Save; only cheque vouchers enable the customer
        ' name, number and CCode date.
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

    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        ' Looks up the account by code in its own DataSet so the shared DS is left untouched. A
        ' match sets Mos, NumCode and SName; no match or an empty code resets NumCode to 0.
        If SCode.Text <> "" Then
            Dim DS_A As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Sql_Text(SCode.Text) & "'", "ACC_A", DS_A)
            If DS_A.Tables("ACC_A").Rows.Count > 0 Then
                Mos = CInt(DS_A.Tables("ACC_A").Rows(0).Item("Mos").ToString)
                NumCode = Val(DS_A.Tables("ACC_A").Rows(0).Item("Number").ToString)
                SName.Text = DS_A.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                SName.Text = ""
                NumCode = 0
            End If
            DS_A.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
            NumCode = 0
        End If
    End Sub

    Private Sub SNumRec_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SNumRec.KeyDown, SDate.KeyDown, SMoney.KeyDown, SolM.KeyDown, SP.KeyDown, Note.KeyDown, Customer.KeyDown, NCustomer.KeyDown, CCode.KeyDown, NoInv.KeyDown, SNumInv.KeyDown, Amount.KeyDown, NumB.KeyDown, RMoney.KeyDown
        ' Enter moves focus to the next control, as Tab would.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        ' Enter moves on only when an account is loaded. F4, or Enter without a valid account,
        ' opens FrmALA2 when Users_EmpChk(11) allows it, passing the current code and name through
        ' tCode and tName.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then    '================================ Tab if NumCode Valid
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_EmpChk(11) Then
            Dim FrmI As New FrmALA2
            tCode = SCode.Text
            tName = SName.Text
            i = FrmI.ShowDialog(Me)
            If i = System.Windows.Forms.DialogResult.OK Or i = System.Windows.Forms.DialogResult.Yes Then
                ' Copying the chosen code into SCode raises SCode_TextChanged, which loads NumCode
                ' and SName for it.
                SCode.Text = FrmI.DG(1, FrmI.DG.CurrentRow.Index).Value
            End If
            FrmI.Dispose()
        End If
    End Sub

    Private Sub SNumRec_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SNumRec.KeyPress, Note.KeyPress, Notes.KeyPress, Customer.KeyPress, RMoney.KeyPress, SName.KeyPress
        ' Blocks typing the apostrophe character into these text fields.
        If e.KeyChar = Chr(39) Then e.Handled = True
    End Sub
    Private Sub SCode_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, NCustomer.KeyPress
        ' Allows only backspace (8), minus (45) and digits 0 to 9 (48 to 57).
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then e.Handled = False Else e.Handled = True
    End Sub
    Private Sub SolM_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, Amount.KeyPress
        ' Same filter as SCode_KeyPress with the decimal point (46) added for fractional values.
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57 Then e.Handled = False Else e.Handled = True
    End Sub

    Private Sub Label10_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label10.MouseDown
        ' Acts only when an account is loaded and its Mos equals 1.
        If NumCode = 0 Or Mos <> 1 Then Exit Sub     '================ (No Account)

        If e.Button = MouseButtons.Right Then
            PopMnu.Show(MousePosition.X, MousePosition.Y)
        End If
        ' T_NumRec and tCode are set on any mouse button, before a menu item can run; T_NumRec is
        ' the same shared value FrmQNA1_Load reads when a voucher form opens.
        T_NumRec = NumCode
        tCode = SCode.Text
    End Sub

    Private Sub EditAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim FrmI As New FrmANA2
        ' Sets the shared New_Edit(1), Is_Save(1) and GSearch(2) before FrmANA2 opens;
        ' Users_Check(10) chooses a modeless window over a modal one.
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then FrmI.Show(Me) Else FrmI.ShowDialog(Me)
    End Sub

    Private Sub MoveAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim FrmI As New FrmIAA2
        If Users_Check(10) Then FrmI.Show(Me) Else FrmI.ShowDialog(Me)
    End Sub

    Private Sub Label5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label5.Click
        ' Works only for a saved voucher, passing NumRec as tNumInv, SDate as F_Date and CardG_SP
        ' as False to a modal FrmSEA3.
        If NumRec = 0 Then Exit Sub

        Dim FrmI As New FrmSEA3
        tNumInv = NumRec
        F_Date = SDate.Value
        CardG_SP = False
        FrmI.ShowDialog(Me)
    End Sub

End Class
