' Edits one receipt or payment voucher, stored as a header row in ACC_D and a single line row in
' ACC_E and read back through ACC_D_E. Load and CmdNew both go through Fill_Card, which fills the
' controls from the record numbered NumRec or, when none exists, prepares a new voucher with the
' next book number. Saving runs S_Save, then Is_Older for the receipt-number check, then SS_Save,
' which undoes any earlier posting, rewrites the rows and posts again when Send is set; Majed then
' resets button access. The module-level Ok flag carries success from these steps back to CmdNew
' and CmdExit, and NumRec = 0 marks a voucher not yet saved. Printing copies the on-screen values
' into a local Access report database and prints them through a Crystal report.
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6
Imports ADODB
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports MySql.Data.MySqlClient

Public Class FrmQNE1
    ''' <summary>
    ''' Shared by Fill_Card, SS_Save, CmdPrint and Amount_TextChanged; the first three clear its
    ''' rows when done.
    ''' </summary>
    Private DS As New DataSet
    ''' <summary>
    ''' The counter account (cash, bank or cheques). Fill_Card loads it and SS_Save picks it from
    ''' the payment type; it is the second side of every posting.
    ''' </summary>
    Dim CodeD, NameD As String
    ''' <summary>
    ''' Ok reports the result of the last check or save to the caller. Send means the voucher is
    ''' posted to balances through Make_HR. Audit comes from the stored record, and Majed uses it to
    ''' lock editing.
    ''' </summary>
    Dim Ok, Send, Audit As Boolean
    ''' <summary>
    ''' Number of the ACC_D header being edited. Zero means unsaved, and SS_Save then takes a new
    ''' number from Add_Rec_Empty.
    ''' </summary>
    Dim NumRec As Integer
    ''' <summary>
    ''' Number of the ACC_A account matching SCode, or 0 when nothing matches. S_Save refuses to
    ''' save while it is 0.
    ''' </summary>
    Dim NumCode As Integer
    ''' <summary>
    ''' Scratch value used for the book number filled in by Read_NumB_ACC_D and for dialog results.
    ''' SS_Save declares its own i, which is why it writes Me.i.
    ''' </summary>
    Dim i As Integer
    ''' <summary>
    ''' Taken from the matched ACC_A row. Label10 opens its menu only when this is 1.
    ''' </summary>
    Dim Mos As Integer
    ''' <summary>
    ''' Hidden lists filled by Read_Money in step with the SMoney items, holding each currency's
    ''' RMoney text and SolM rate. They are matched by index in SMoney_SelectedIndexChanged.
    ''' </summary>
    Dim LRMoney As New ListBox
    Dim LSolM As New ListBox

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a quoted SQL literal, e.g. it's
    ''' becomes it''s.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' When MR is True, the voucher type, currency and account are reset to the user defaults; when
    ''' False they carry over. CmdNew passes Not Users_Check(24). If the record read fails, the
    ''' method stops with the fields cleared and Majed is not run.
    ''' </summary>
    Private Sub Fill_Card(ByVal MR As Boolean)
        On Error Resume Next
        If MR Then
            SolM.Text = Users_SolM1
            NoInv.Text = tNoInv
            NumCode = 0
            SCode.Text = ""
            SName.Text = ""
            SMoney.Text = Users_Money1
            RMoney.Text = Users_RmzMoney1
        End If
        NCustomer.Text = 0
        CCode.Value = Now.Date
        SP.Checked = False
        NameD = ""
        Send = False
        Note.Text = ""
        Notes.Text = ""
        Customer.Text = ""
        SDate.Value = Now.Date
        SNumInv.Text = "Cash"
        CodeD = ""
        Audit = False
        SNumRec.Text = ""
        Amount.Text = 0

        ' Clears earlier errors so the check below sees only a failure of the read itself.
        Err.Clear()
        Read_To_DataSet("SELECT * FROM [ACC_D_E] Where [Number] = " & NumRec, "ACC_D_E", DS)
        If Err.Number <> 0 Then Exit Sub
        If DS.Tables("ACC_D_E").Rows.Count > 0 Then
            CodeD = DS.Tables("ACC_D_E").Rows(0).Item("CodeD").ToString
            NameD = DS.Tables("ACC_D_E").Rows(0).Item("NameD").ToString
            NumB.Text = DS.Tables("ACC_D_E").Rows(0).Item("NumB").ToString
            SNumRec.Text = DS.Tables("ACC_D_E").Rows(0).Item("NumRec").ToString
            SDate.Value = DS.Tables("ACC_D_E").Rows(0).Item("Date").ToString
            SMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("Money").ToString
            RMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("RMoney").ToString
            SolM.Text = DS.Tables("ACC_D_E").Rows(0).Item("SolM").ToString
            LRMoney.Text = DS.Tables("ACC_D_E").Rows(0).Item("RMoney").ToString
            LSolM.Text = DS.Tables("ACC_D_E").Rows(0).Item("SolM").ToString
            NoInv.Text = DS.Tables("ACC_D_E").Rows(0).Item("NoInvE").ToString
            Notes.Text = DS.Tables("ACC_D_E").Rows(0).Item("Note").ToString
            Note.Text = DS.Tables("ACC_D_E").Rows(0).Item("E_Note").ToString
            ' SS_Save writes the amount to Maden for receipts and to Daen for payments, leaving
            ' the other at 0, so the sum gives the amount either way, e.g. a payment of 250 gives
            ' 0 + 250 = 250.
            Amount.Text = Val(DS.Tables("ACC_D_E").Rows(0).Item("Maden").ToString) + Val(DS.Tables("ACC_D_E").Rows(0).Item("Daen").ToString)
            SP.Checked = DS.Tables("ACC_D_E").Rows(0).Item("SP").ToString
            Audit = DS.Tables("ACC_D_E").Rows(0).Item("Audit").ToString
            Send = DS.Tables("ACC_D_E").Rows(0).Item("Send").ToString
            ' The cheque date is stored as text, empty when no customer was entered; an empty
            ' value falls back to the voucher date.
            If DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString = "" Then
                CCode.Value = DS.Tables("ACC_D_E").Rows(0).Item("Date").ToString
            Else
                Dim CD As Date
                ' Tries the day-first form that SS_Save writes, independent of the machine
                ' culture, before a culture-dependent conversion.
                If Date.TryParseExact(DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString, "dd/MM/yyyy", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, CD) Then CCode.Value = CD Else CCode.Value = Convert.ToDateTime(DS.Tables("ACC_D_E").Rows(0).Item("CCode").ToString)
            End If
            Customer.Text = DS.Tables("ACC_D_E").Rows(0).Item("Customer").ToString
            NCustomer.Text = DS.Tables("ACC_D_E").Rows(0).Item("NCustomer").ToString
            SCode.Text = DS.Tables("ACC_D_E").Rows(0).Item("E_Code").ToString
            SName.Text = DS.Tables("ACC_D_E").Rows(0).Item("Name").ToString
            NumCode = DS.Tables("ACC_D_E").Rows(0).Item("NumCode").ToString
            SNumInv.Text = DS.Tables("ACC_D_E").Rows(0).Item("SNumInv").ToString
            Me.Text = NoInv.Text & " / " & DS.Tables("ACC_D_E").Rows(0).Item("UserName").ToString
        Else
            ' No stored record: NumB shows the next book number left in i by Read_NumB_ACC_D, and
            ' the caption marks the voucher as new.
            Read_NumB_ACC_D(NoInv.Text, i, SNumRec.Text)
            NumB.Text = i
            Me.Text = NoInv.Text & " / " & Users_UserName & " - New"
        End If
        ' Drops the rows read here so the next use of the shared DataSet starts empty.
        DS.Clear()
        ' Runs after Audit and SDate are loaded, because its locking rules depend on both.
        Majed()
    End Sub

    ''' <summary>
    ''' Sets Ok True when no Code 2 header has the same voucher type and receipt number, or when the
    ''' first match is this record. The three branches run the same query for each DatabaseType. Any
    ''' error leaves Ok False.
    ''' </summary>
    Private Sub Is_Older()
        On Error Resume Next
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "Select [Number] From [ACC_D] Where [Code] = 2 And [NoInvE] = @NoInvE And [NumRec] = @NumRec"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@NoInvE", NoInv.Text)
            GSQLCmd.Parameters.AddWithValue("@NumRec", SNumRec.Text)
            GDR = GSQLCmd.ExecuteReader
            ' Parameters are cleared right after use so the shared command is clean for its next
            ' caller.
            GSQLCmd.Parameters.Clear()
            GDR.Read()
            ' For example, when editing record 57 whose receipt number matches only row 57, Ok is
            ' True; for a new voucher (NumRec 0) that matches an existing row, Ok is False.
            If GDR.HasRows = False Then Ok = True Else Ok = (GDR.Item("Number") = NumRec)
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            ' OleDb binds ? placeholders by position, so the parameters must be added in query
            ' order; their names are ignored.
            AccessCmd.CommandText = "Select [Number] From [ACC_D] Where [Code] = 2 And [NoInvE] = ? And [NumRec] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@NoInvE", NoInv.Text)
            AccessCmd.Parameters.AddWithValue("@NumRec", SNumRec.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessCmd.Parameters.Clear()
            AccessDR.Read()
            If AccessDR.HasRows = False Then Ok = True Else Ok = (AccessDR.Item("Number") = NumRec)
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number From ACC_D Where Code = 2 And NoInvE = @NoInvE And NumRec = @NumRec"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@NoInvE", NoInv.Text)
            MySQLCmd.Parameters.AddWithValue("@NumRec", SNumRec.Text)
            MyDR = MySQLCmd.ExecuteReader
            MySQLCmd.Parameters.Clear()
            MyDR.Read()
            If MyDR.HasRows = False Then Ok = True Else Ok = (MyDR.Item("Number") = NumRec)
            MyDR.Close()
        End If
        ' An error anywhere above counts as a clash, so S_Save treats it as a duplicate receipt
        ' number.
        If Err.Number <> 0 Then Ok = False
    End Sub

    ''' <summary>
    ''' Works in a fixed order: undo the old posting, delete the old line, create the header if the
    ''' voucher is new, choose the counter account, rewrite the header, insert one line, and post
    ''' again if Send is set. Any error jumps to the handler, which sets Ok False.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err

        Me.Cursor = Cursors.AppStarting

        Dim i, ii As Integer
        Dim SSend, SendD As String

        If NumRec > 0 Then
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumRec, "ACC_D", DS)
            ' The stored Send text converts to Boolean. Only a voucher that was posted has balance
            ' effects to undo.
            If DS.Tables("ACC_D").Rows(0).Item("Send").ToString Then
                Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumRec, "ACC_E", DS)

                ' Each stored line is reversed with its negated amount, on the same sides that
                ' posting used. For example, a posted receipt of 100 (stored as Daen 100) produces
                ' Make_HR(-100, …, False, line code) and Make_HR(-100, …, True, CodeD), cancelling
                ' the original +100 calls. The counter account comes from the stored header, so
                ' the old account is undone even if the payment type has changed.
                For i = 0 To DS.Tables("ACC_E").Rows.Count - 1
                    If Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString) <> 0 Then
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, True, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, False, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                    Else
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, False, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                        Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, True, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                    End If
                Next
                DS.Tables("ACC_E").Clear()
            End If
            DS.Clear()

            ' Old lines are deleted whether or not the voucher was posted; the insert below
            ' replaces them.
            Data_Delete("ACC_E", " Where [Number] = " & NumRec)
        End If

        ' A new voucher gets its book number now, and Add_Rec_Empty creates the header row whose
        ' Number the update below targets.
        If NumRec = 0 Then
            Read_NumB_ACC_D(NoInv.Text, Me.i, "")
            NumB.Text = Me.i
            NumRec = Add_Rec_Empty(12, "ACC_D")
        End If

        ' The item text must match exactly, including the leading space in " Cheques". Cash and
        ' Bank clear the cheque fields. Any other text keeps the CodeD and NameD already loaded.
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

        ' The cheque date is written as dd/MM/yyyy text only when a customer is entered; Fill_Card
        ' reads it back in that format.
        If Customer.Text = "" Then
            SendD = ""
        Else
            SendD = Format(CCode.Value, "dd/MM/yyyy")
        End If

        If Send Then
            SSend = "مرحل"
        Else
            SSend = "غير مرحل"
        End If
        ' A receipt writes header Maden = amount and Betwen = +amount, with the line on Daen. A
        ' payment is the mirror image, with Betwen = -amount and the line on Maden; e.g. a payment
        ' of 100 gives header Daen 100 and Betwen -100. Any other NoInv text writes neither row.
        ' Audit is reset to False on every save.
        If NoInv.Text = "Receipt Voucher" Then
            Data_UpDate("ACC_D", "[NoInv] = 'إيصال قبض', [NoInvE] = 'Receipt Voucher', [NumB] = " & NumB.Text & ", [Code] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & SqlText(SNumRec.Text) & "', [Maden] = " & Val(Amount.Text) & ", [Daen] = 0, [Betwen] = " & Val(Amount.Text) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [CodeD] = '" & SqlText(CodeD) & "', [NameD] = '" & SqlText(NameD) & "', [Note] = '" & SqlText(Notes.Text) & "', [SP] = " & Change_To_String(SP.Checked) & ", [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SSend & "', [SSendE] = '" & To_English(SSend) & "', [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            ' SSend is reused to carry the payment type into the line's SNumInv column.
            SSend = SNumInv.Text
            Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(SMoney.Text) & "', '" & SqlText(RMoney.Text) & "', " & Val(SolM.Text) & ", " & NumCode & ", '" & SqlText(SCode.Text) & "', '" & SqlText(SName.Text) & "', 0, " & Val(Amount.Text) & ", '" & SqlText(Note.Text) & "', " & Change_To_String(False) & ", '" & SqlText(SSend) & "', 0, '', 0, 0, " & Val(NCustomer.Text) & ", '" & SendD & "', '" & SqlText(Customer.Text) & "', '" & Format(SDate.Value, S_Date) & "'")
        ElseIf NoInv.Text = "Payment Voucher" Then
            Data_UpDate("ACC_D", "[NoInv] = 'إيصال دفع', [NoInvE] = 'Payment Voucher', [NumB] = " & NumB.Text & ", [Code] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & SqlText(SNumRec.Text) & "', [Daen] = " & Val(Amount.Text) & ", [Maden] = 0, [Betwen] = " & -Val(Amount.Text) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [CodeD] = '" & SqlText(CodeD) & "', [NameD] = '" & SqlText(NameD) & "', [Note] = '" & SqlText(Notes.Text) & "', [SP] = " & Change_To_String(SP.Checked) & ", [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & SSend & "', [SSendE] = '" & To_English(SSend) & "', [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
            SSend = SNumInv.Text
            Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Daen], [Maden], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(SMoney.Text) & "', '" & SqlText(RMoney.Text) & "', " & Val(SolM.Text) & ", " & NumCode & ", '" & SqlText(SCode.Text) & "', '" & SqlText(SName.Text) & "', 0, " & Val(Amount.Text) & ", '" & SqlText(Note.Text) & "', " & Change_To_String(False) & ", '" & SqlText(SSend) & "', 0, '', 0, 0, " & Val(NCustomer.Text) & ", '" & SendD & "', '" & SqlText(Customer.Text) & "', '" & Format(SDate.Value, S_Date) & "'")
        End If
        If Send Then
            SSend = Format(SDate.Value, S_Date)
            If NoInv.Text = "Receipt Voucher" Then
                Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, True, CodeD, NumRec, SDate.Value)
                ' Make_HR returning below zero on the line account triggers only a warning; the
                ' save still completes with Ok unchanged.
                If Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, False, SCode.Text, NumRec, SDate.Value) < 0 Then
                    MsgBox("The account " & _
                           SCode.Text & " - " & SName.Text & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf NoInv.Text = "Payment Voucher" Then
                Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, False, CodeD, NumRec, SDate.Value)
                If Make_HR(Val(Amount.Text), Val(SolM.Text), SMoney.Text, True, SCode.Text, NumRec, SDate.Value) < 0 Then
                    MsgBox("The account " & _
                           SCode.Text & " - " & SName.Text & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                End If
            End If
        End If
        Me.Cursor = Cursors.Default
        ' Rewrites the caption without the " - New" mark, since the record now exists.
        Me.Text = NoInv.Text & " / " & Users_UserName
        Exit Sub
' Ok = False stops S_Save from marking the form saved and stops CmdNew or CmdExit from moving on.
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Opens the connection first, because Is_Older and SS_Save use the shared commands, and calls
    ''' Close_Net on each way out.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        Open_Net()
        ' NumCode is 0 when SCode is blank or matches no ACC_A row.
        If NumCode = 0 Then
            MsgBox("You may not save, without the customer Name", MsgBoxStyle.Exclamation, STitle)
            SCode.Focus()
            Ok = False
            Close_Net()
            Exit Sub
        End If
        ' A blank receipt number skips the duplicate check.
        If Trim(SNumRec.Text) = "" Then
            Ok = True
        Else
            Is_Older()
        End If
        If Ok Then
            ' Without permission 12, a voucher not yet posted asks whether to post, but only with
            ' permission 37. Otherwise i = 7, which equals MsgBoxResult.No, so the voucher is
            ' saved unposted. With permission 12, or once posted, Send stays True.
            If Users_Check(12) = False And Send = False Then
                If Users_Check(37) Then
                    i = MsgBox("Do you want to confirm receipt ?", MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
                Else
                    i = 7
                End If
                ' Cancel returns with Ok False, so CmdNew and CmdExit also stop.
                If i = MsgBoxResult.Cancel Then Ok = False : Close_Net() : Exit Sub
                If i = MsgBoxResult.Yes Then Send = True Else Send = False
            Else
                Send = True
            End If
            If Ok Then
                SS_Save()
                ' Access is recomputed because the saved date and Audit flag may have changed.
                Majed()
                If Ok Then Is_Save(12) = True
                SNumRec.Focus()
            End If
        Else
            ' The receipt number clashes with another voucher: a fresh book number is shown, and
            ' the user has to save again.
            MsgBox("Receipt number entry already exists, will be changed automatically, save again !", MsgBoxStyle.Exclamation, STitle)
            Read_NumB_ACC_D(NoInv.Text, i, SNumRec.Text)
            NumB.Text = i
            SNumRec.Focus()
            Ok = False
        End If
        Close_Net()
    End Sub

    ''' <summary>
    ''' Only ever turns New_Edit(12) off; CmdNew turns it back on. An audited voucher locks without
    ''' permission 40. Without permission 0, a positive Users_Text03 gives an edit window in days
    ''' counted from the voucher date: with 3, editing is allowed on that date and the next two
    ''' days, and locked from the third day after.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        Dim TDate As Date
        If Audit AndAlso Not Users_CheckL(40) Then New_Edit(12) = False
        If Not Users_CheckL(0) AndAlso Val(Users_Text03) > 0 AndAlso New_Edit(12) Then
            TDate = SDate.Value
            TDate = DateAdd(DateInterval.Day, Val(Users_Text03) - 1, TDate)
            If Now.Date > TDate Then New_Edit(12) = False
        End If

        CmdNew.Enabled = Users_CheckL(33)
        CmdPrint.Enabled = Users_CheckL(35)
        CmdSave.Enabled = New_Edit(12)
        SP.Visible = Users_CheckL(36)
        EditAC.Enabled = Users_EmpChk(12)
        MoveAC.Enabled = Users_CheckL(153)
        ' The receipt number can be typed only with permission 0.
        SNumRec.ReadOnly = Not Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Splits the amount at the decimal point and scales the fraction by the currency's SolO. For
    ''' example, "12.5" with SolO 100 gives v1 = 12 and v2 = 0.5 × 100 = 50, and both are then
    ''' turned into words.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim v1, v2 As String
        Dim Rs As Recordset

        v1 = ""
        v2 = ""
        Rs = New Recordset
        Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SqlText(SMoney.Text) & "'", "ACC_Y", DS)

        If Amount.Text.Contains(".") Then
            v1 = Amount.Text.Substring(0, Amount.Text.IndexOf("."))
            v2 = Val(Amount.Text.Substring(Amount.Text.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString)
        Else
            v1 = Val(Amount.Text)
        End If
        v1 = NumberToEnWord(Val(v1), True)
        v2 = NumberToEnWord(Val(v2), True)

        ' State 1 means the ADO connection is open. The four report tables are emptied so the
        ' report shows only this voucher.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From [Temp]")
        dbTemp.Execute("Delete * From [ACC_D]")
        dbTemp.Execute("Delete * From [ACC_E]")
        dbTemp.Execute("Delete * From [Constants]")
        ' Each table gets one row, added only when Open_Rec returns 0.
        If Open_Rec(dbTemp, Rs, "Select * From [ACC_D]") = 0 Then
            Rs.AddNew()
            Rs.Fields("Date").Value = SDate.Value
            Rs.Fields("NumB").Value = NumB.Text
            Rs.Fields("NumRec").Value = SNumRec.Text
            Rs.Fields("NoInvE").Value = NoInv.Text
            Rs.Fields("NoInv").Value = To_Arabic(NoInv.Text)
            ' Maden holds the amount for both voucher types in this printed copy.
            Rs.Fields("Maden").Value = Val(Amount.Text)
            Rs.Fields("Money").Value = SMoney.Text
            Rs.Fields("RMoney").Value = RMoney.Text
            Rs.Fields("SolM").Value = Val(SolM.Text)
            Rs.Fields("CodeD").Value = CodeD
            Rs.Fields("NameD").Value = NameD
            Rs.Fields("Note").Value = Notes.Text
            Rs.Update()
        End If
        If Open_Rec(dbTemp, Rs, "Select * From [ACC_E]") = 0 Then
            Rs.AddNew()
            Rs.Fields("Money").Value = SMoney.Text
            Rs.Fields("RMoney").Value = RMoney.Text
            Rs.Fields("SolM").Value = Val(SolM.Text)
            Rs.Fields("Code").Value = SCode.Text
            Rs.Fields("Name").Value = SName.Text
            Rs.Fields("Maden").Value = Val(Amount.Text)
            Rs.Fields("Note").Value = Note.Text
            Rs.Fields("SNumInv").Value = SNumInv.Text
            If Customer.Text = "" Then
                Rs.Fields("CCode").Value = ""
            Else
                Rs.Fields("CCode").Value = Format(CCode.Value, "dd/MM/yyyy")
            End If
            Rs.Fields("Customer").Value = Customer.Text
            Rs.Fields("NCustomer").Value = NCustomer.Text
            Rs.Fields("Date").Value = SDate.Value
            Rs.Update()
        End If
        If Open_Rec(dbTemp, Rs, "Select * From [Temp]") = 0 Then
            Rs.AddNew()
            Rs.Fields("Total1").Value = v1
            Rs.Fields("Total2").Value = v2
            Rs.Fields("Money1").Value = SMoney.Text
            ' The ACC_Y PMoney value goes beside the fractional words.
            Rs.Fields("Money2").Value = DS.Tables("ACC_Y").Rows(0).Item("PMoney").ToString
            Rs.Update()
        End If
        If Open_Rec(dbTemp, Rs, "Select * From [Constants]") = 0 Then
            Rs.AddNew()
            Rs.Fields("Title1").Value = Users_Title1
            Rs.Fields("Title2").Value = Users_Title2
            Rs.Fields("Title3").Value = Users_Title3
            Rs.Fields("Digits").Value = Users_Digits
            Rs.Update()
        End If
        Rs.Close()
        dbTemp.Close()
        DS.Clear()


        ' Reads the filled tables back through ReportCon into DataReportSet for the Crystal
        ' report, then clears them.
        ReportCon.Open()
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [ACC_D]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_D")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [ACC_E]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_E")
        DataReportAdapter = New OleDbDataAdapter("SELECT * FROM [Temp]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Temp")
        ReportCon.Close()
        ClassReportE.Print_Crystal(DataReportSet, 104, False)
        DataReportSet.Clear()
    End Sub

    ''' <summary>
    ''' Ok is preset to True so that the no-prompt path and a No answer both continue. A Yes runs
    ''' S_Save, which can clear Ok and keep the current voucher on screen.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Dim RV As Integer

        Ok = True
        If CmdSave.Enabled AndAlso Users_Check(0) Then
            RV = MsgBox(LMessage(18), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If RV = MsgBoxResult.Cancel Then Exit Sub
            Me.Cursor = Cursors.AppStarting
            If RV = MsgBoxResult.Yes Then S_Save()
        End If
        If Ok Then
            New_Edit(12) = True
            NumRec = 0
            Fill_Card(Not Users_Check(24))
            SNumRec.Focus()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
    End Sub

    ''' <summary>
    ''' Same flow as CmdNew: the form closes unless Cancel is chosen or a requested save fails.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim RV As Integer
        If CmdSave.Enabled AndAlso Users_Check(3) Then
            RV = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If RV = MsgBoxResult.Cancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.AppStarting
            If RV = MsgBoxResult.Yes Then S_Save()
            Me.Cursor = Cursors.Default
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Shortcuts work by focusing a button and sending Enter. F9 and F10 act only while their
    ''' button is enabled; Escape always acts.
    ''' </summary>
    Private Sub FrmQNE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.F9 And CmdNew.Enabled Then CmdNew.Focus() : SendKeys.Send("{Enter}") : Exit Sub
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then CmdSave.Focus() : SendKeys.Send("{Enter}") : Exit Sub
        If e.KeyCode = Keys.Escape Then CmdExit.Focus() : SendKeys.Send("{Enter}") : Exit Sub
    End Sub

    ''' <summary>
    ''' The caller picks the record to open by setting T_NumRec; 0 opens a new voucher.
    ''' </summary>
    Private Sub FrmQNE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Read_Money(SMoney, LRMoney, LSolM)
        NumRec = T_NumRec
        Fill_Card(True)
    End Sub

    ''' <summary>
    ''' Keeps the hidden lists on the same index, so the rate and RMoney text follow the chosen
    ''' currency.
    ''' </summary>
    Private Sub SMoney_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        ' A blank or zero SolM becomes 1, while typing only once the box is left. The reassignment
        ' fires this handler once more and stops, since Val("1") is not 0.
        If Val(SolM.Text) = 0 And Not SolM.Focused Then SolM.Text = 1
    End Sub

    ''' <summary>
    ''' Covers a blank or zero left while the box had focus, which TextChanged skips.
    ''' </summary>
    Private Sub SolM_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.Leave
        If Val(SolM.Text) = 0 Then SolM.Text = 1
    End Sub

    ''' <summary>
    ''' Shows the amount in words as it is typed and copies its whole part into NCustomer, e.g.
    ''' "250.75" gives 250. Errors, such as a currency with no ACC_Y row, are ignored.
    ''' </summary>
    Private Sub Amount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Amount.TextChanged
        On Error Resume Next
        If Amount.Text.Contains(".") Then
            Label9.Text = NumberToEnWord(Val(Amount.Text.Substring(0, Amount.Text.IndexOf("."))), True) & " , "
            ' The fraction is scaled by SolO of the chosen currency, as printing does.
            Read_To_DataSet_P("SELECT * FROM [ACC_Y] Where [Money] = @P0", "ACC_Y", DS, SMoney.Text)
            Label9.Text &= NumberToEnWord(Val(Amount.Text.Substring(Amount.Text.IndexOf("."))) * Val(DS.Tables("ACC_Y").Rows(0).Item("SolO").ToString), True)
        Else
            Label9.Text = NumberToEnWord(Val(Amount.Text), True)
        End If
        NCustomer.Text = Int(Val(Amount.Text))
    End Sub
    ''' <summary>
    ''' Cheque details can be entered only for the " Cheques" payment type.
    ''' </summary>
    Private Sub SNumInv_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SNumInv.SelectedIndexChanged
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

    ''' <summary>
    ''' Looks up the typed code in ACC_A. A match sets NumCode, SName and Mos; blank text or no
    ''' match zeroes NumCode, which blocks saving. Mos keeps its old value when there is no match,
    ''' but Label10 checks NumCode first.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        Dim D As New DataSet
        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(SCode.Text) & "'", "ACC_A", D)
            If D.Tables("ACC_A").Rows.Count > 0 Then
                Mos = D.Tables("ACC_A").Rows(0).Item("Mos").ToString
                NumCode = Val(D.Tables("ACC_A").Rows(0).Item("Number").ToString)
                SName.Text = D.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                SName.Text = ""
                NumCode = 0
            End If
            D.Tables("ACC_A").Clear()
        Else
            SName.Text = ""
            NumCode = 0
        End If
    End Sub
    ''' <summary>
    ''' Enter moves to the next control in these fields, as Tab does.
    ''' </summary>
    Private Sub SNumRec_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SNumRec.KeyDown, RMoney.KeyDown, NumB.KeyDown, SDate.KeyDown, SMoney.KeyDown, SP.KeyDown, SolM.KeyDown, Amount.KeyDown, NoInv.KeyDown, SNumInv.KeyDown, Customer.KeyDown, CCode.KeyDown, Note.KeyDown, NCustomer.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    ''' <summary>
    ''' Enter moves on only once the code matches an account. F4, or Enter with no match, opens the
    ''' FrmALE2 picker when permission 11 allows; And binds tighter than Or, so this reads F4 Or
    ''' (Enter And NumCode = 0). The chosen row's column 1 becomes the code, which re-runs the
    ''' lookup.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then SendKeys.Send("{TAB}") : Exit Sub
        If (e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Enter And NumCode = 0) And Users_EmpChk(11) Then
            Dim F As New FrmALE2
            tCode = SCode.Text
            tName = SName.Text
            i = F.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
            F.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Blocks typing an apostrophe in these free-text fields.
    ''' </summary>
    Private Sub SNumRec_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SNumRec.KeyPress, RMoney.KeyPress, SName.KeyPress, Customer.KeyPress, Note.KeyPress, Notes.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Allows only backspace (8), minus (45) and digits. The handler below also allows the period
    ''' (46).
    ''' </summary>
    Private Sub SCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SCode.KeyPress, NCustomer.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    Private Sub SolM_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles SolM.KeyPress, Amount.KeyPress
        If Asc(e.KeyChar) = 8 Or Asc(e.KeyChar) = 45 Or Asc(e.KeyChar) = 46 Or (Asc(e.KeyChar) >= 48 And Asc(e.KeyChar) <= 57) Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Only a matched account whose Mos is 1 reacts. The popup opens on a right click, but any
    ''' button leaves the account number and code in T_NumRec and tCode.
    ''' </summary>
    Private Sub Label10_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label10.MouseDown
        If NumCode = 0 Or Mos <> 1 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then PopMnu.Show(MousePosition.X, MousePosition.Y)
        T_NumRec = NumCode
        tCode = SCode.Text
    End Sub
    ''' <summary>
    ''' Prepares the shared flags and opens FrmANE2, modeless when permission 10 is set and modal
    ''' otherwise.
    ''' </summary>
    Private Sub EditAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim F As New FrmANE2
        New_Edit(1) = Users_EmpChk(12)
        Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then F.Show(Me) Else F.ShowDialog(Me)
    End Sub
    ''' <summary>
    ''' Opens FrmIAE2 the same way, modeless or modal depending on permission 10.
    ''' </summary>
    Private Sub MoveAC_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim Fa As New FrmIAE2
        If Users_Check(10) Then Fa.Show(Me) Else Fa.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Acts only on a saved voucher, passing its number and date to FrmSEE3 through shared
    ''' variables.
    ''' </summary>
    Private Sub Label5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Label5.Click
        If NumRec = 0 Then Exit Sub
        Dim F As New FrmSEE3
        tNumInv = NumRec
        F_Date = SDate.Value
        CardG_SP = False
        F.ShowDialog(Me)
    End Sub
End Class
