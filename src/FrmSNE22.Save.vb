' Saves the current point-of-sale invoice and then collects payment. Save first copies the lines
' through Ins_To_Flex2, then calls S_Save. S_Save checks the account and total, turns PayE into
' the shared amounts (SolD, SolPay, Payment, PCash, PCredit, PDebit), gets an invoice number,
' calls SS_Save, and refreshes button rights through Garsarex. For a sent invoice that saved, Save
' then opens the payment dialog that matches PayE, prints receipts, or on result 2 runs SS_Save
' again with Send and Ok cleared. Sum_Qty recalculates one grid row after an edit, refreshes the
' totals and shows the price on the customer pole display or second screen.
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Open_Net()
        ' Each validation exit sets Ok False and skips saving, so Save opens no payment dialog
        ' afterwards.
        If SCode = "" Then
            MsgBox("You cannot save, without the account entry", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("You cannot save, without invoice value", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
        Else

            ' Cash puts the whole net on the cash side. For example, SolNet 150 gives SolD,
            ' SolPay, Payment and PCash all 150, with PCredit and PDebit 0.
            If PayE = "Cash" Then
                SolD = CDbl(SolNet.Text)
                SolPay = SolD
                Payment = SolD

                PCash = SolD
                PCredit = 0
                PDebit = 0

            ElseIf PayE = "Credit" Then
                ' Credit keeps the full net as the invoice value but records no payment received.
                SolD = CDbl(SolNet.Text)
                SolPay = SolD
                Payment = 0

                PCash = 0
                PCredit = SolD
                PDebit = 0
            Else
                ' Any other PayE uses the PCash and PCredit the caller has already set. For
                ' example, 60 cash and 40 credit give SolD 100 and Payment 60.
                SolD = Math.Round(PCash + PCredit, Users_Digits)
                SolPay = SolD
                Payment = PCash
            End If

            ' A sent invoice with no number gets one before saving, and "Shift 4" invoices draw it
            ' from a different counter.
            If Trim(NumInv.Text) = "" And Send Then
                If TPay.Text = "Shift 4" Then
                    Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Call Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                End If
            End If

            ' An empty number counts as Ok; otherwise Ok keeps whatever Is_Older leaves, and a
            ' False result makes the next block read a fresh number.
            If Trim(NumInv.Text) = "" Then
                Ok = True
            Else
                Call Is_Older()
            End If
            ' Unsent invoices get a number from Read_NumB_Stock_F with an empty current number,
            ' while sent ones go through the Send variant. Outside "Shift 4", both also refresh
            ' PayTime for the sale date.
            If Ok = False And Send = False Then
                If TPay.Text = "Shift 4" Then
                    Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Call Read_NumB_Stock_F("8", NumB, "")
                    Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text) 'News 17/09/2013
                End If
            ElseIf Ok = False And Send = True Then
                If TPay.Text = "Shift 4" Then
                    Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Call Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                    Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text) 'News 17/09/2013
                End If
            End If

            ' Ok is forced True so that Save goes on to its payment dialogs. The two validation
            ' exits above and a failed SS_Save leave Ok False.
            Ok = True
            Call SS_Save()
            Call Garsarex()
            ' Is_Save(18) is marked only if SS_Save kept Ok True; Garsarex runs either way so the
            ' buttons match the new Send state.
            If Ok Then Is_Save(18) = True
            BBarCode.Focus()
            ' Ref(1) and Ref(2) are skipped for the nested S_Save(False) calls that Save's Debit
            ' branch makes.
            If IsRef And Ok Then Call Ref(1) : Call Ref(2)
        End If
        ' Close_Net pairs with Open_Net at the top and runs on the validation exits too.
        Close_Net()
        BBarCode.Focus()
    End Sub
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next

        ' The grid lines are copied before every S_Save; the Debit branch repeats this before its
        ' own re-saves because it changes the payment amounts.
        Call Ins_To_Flex2()
        Call S_Save(IsRef)
        ' Ok and Send are read after S_Save has set them, so the payment dialogs open only for a
        ' sent invoice that passed validation and was saved.
        If Ok And Send And PayE = "Cash" Then 'News 23/11/2013 Open News 12/12/2013
            Dim FrmSEE2 As New FrmSEE2
            ' tColor carries the net amount into the dialog; after a confirmed cash payment it is
            ' replaced by the amount received, and tMensure by the change.
            tColor = SolNet.Text
            ' The pole display is closed while the modal dialog is up and reopened by Open_Pole
            ' afterwards, on every result.
            Call Close_Pole()
            i = FrmSEE2.ShowDialog(Me)
            ' Result 1 confirms and prints; result 2 turns the sale back into an unsent invoice.
            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim PrintDoc = New PrintDocument()
                    tColor = FrmSEE2.SolD.Text
                    tMensure = FrmSEE2.Balance.Text
                    ' Setting 35 adds a run of PrintPageHandler1 copies before the
                    ' PrintPageHandler2 copies, both on the Users_Text01 printer. A CPrint of 0 or
                    ' non-numeric text prints nothing.
                    If Users_Check(35) Then
                        PrintDoc.PrinterSettings.PrinterName = Users_Text01
                        For J As Double = 1 To Val(FrmSEE2.CPrint.Text)
                            ' The handler is attached just for one Print call and detached right
                            ' after, so each page event has only one handler and later copies
                            ' don't stack handlers.
                            AddHandler PrintDoc.PrintPage, AddressOf PrintPageHandler1
                            PrintDoc.Print()
                            RemoveHandler PrintDoc.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    PrintDoc.PrinterSettings.PrinterName = Users_Text01
                    For J As Double = 1 To Val(FrmSEE2.CPrint.Text)
                        AddHandler PrintDoc.PrintPage, AddressOf PrintPageHandler2
                        PrintDoc.Print()
                        RemoveHandler PrintDoc.PrintPage, AddressOf PrintPageHandler2
                    Next
                End If

                ' The change summary appears only when the dialog left a non-zero balance.
                If Not Val(FrmSEE2.Balance.Text) = 0 Then
                    MsgBox("Required Value : " & Val(FrmSEE2.SolNet.Text) & ControlChars.Cr & "Received Value : " & Val(FrmSEE2.SolD.Text) & ControlChars.Cr & "Change Value : " & Val(FrmSEE2.Balance.Text), MsgBoxStyle.Exclamation, STitle) '<Garsarex14/02/2010>
                End If
            ElseIf i = 2 Then
                '<Garsarex28/02/2010>
                Send = False
                Ok = False
                Call SS_Save()
                '</Garsarex28/02/2010>
            End If
            Call Open_Pole()
            FrmSEE2.Dispose()
        ElseIf Ok And Send And PayE = "Credit" Then
            Dim FrmSEE5 As New FrmSEE5
            tColor = SolNet.Text
            Call Close_Pole()
            ' A credit sale hands back no change, so tMensure is zeroed before the dialog.
            tMensure = 0
            i = FrmSEE5.ShowDialog(Me)
            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim PrintDoc = New PrintDocument()
                    If Users_Check(35) Then
                        PrintDoc.PrinterSettings.PrinterName = Users_Text01
                        For J As Double = 1 To Val(FrmSEE5.CPrint.Text)
                            AddHandler PrintDoc.PrintPage, AddressOf PrintPageHandler1
                            PrintDoc.Print()
                            RemoveHandler PrintDoc.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If
                    PrintDoc.PrinterSettings.PrinterName = Users_Text01
                    For J As Double = 1 To Val(FrmSEE5.CPrint.Text)
                        AddHandler PrintDoc.PrintPage, AddressOf PrintPageHandler2
                        PrintDoc.Print()
                        RemoveHandler PrintDoc.PrintPage, AddressOf PrintPageHandler2
                    Next
                End If
            ElseIf i = 2 Then
                '<Garsarex28/02/2010>
                Send = False
                Ok = False
                Call SS_Save()
                '</Garsarex28/02/2010>
            End If
            Call Open_Pole()
            FrmSEE5.Dispose()
        ElseIf Ok And Send And PayE = "Debit" Then 'News 23/11/2013 Shift Open News 12/12/2013
            Dim FrmSEE6 As New FrmSEE6
            tColor = SolNet.Text
            Call Close_Pole()
            ' The split dialog starts from the current account, names, net and cash/credit
            ' amounts, and may return a different account.
            FrmSEE6.SCode = SCode
            FrmSEE6.SolNet.Text = tColor
            FrmSEE6.Cash.Text = PCash
            FrmSEE6.Credit.Text = PCredit
            FrmSEE6.SName.Text = SName.Text
            FrmSEE6.Customer = Customer.Text
            tMensure = 0
            i = FrmSEE6.ShowDialog(Me)
            ' Yes saves like OK but skips printing, because printing checks for 1 alone.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                ' Not applies only to the first comparison. When cash alone is non-zero, the sale
                ' becomes a plain Cash sale and is saved again through S_Save's Cash branch.
                If Not Val(FrmSEE6.Cash.Text) = 0 And Val(FrmSEE6.Credit.Text) = 0 And Val(FrmSEE6.Debit.Text) = 0 Then
                    tColor = Val(FrmSEE6.Cash.Text)
                    tMensure = Val(FrmSEE6.VChange.Text)
                    SolD = CDbl(SolNet.Text)
                    SolPay = CDbl(SolNet.Text)
                    PCash = SolD
                    PCredit = 0
                    PDebit = 0
                    PayE = "Cash"
                    Payment = SolD
                    Call Ins_To_Flex2()
                    Call S_Save(False)
                ElseIf Val(FrmSEE6.Cash.Text) = 0 And Not Val(FrmSEE6.Credit.Text) = 0 And Val(FrmSEE6.Debit.Text) = 0 Then
                    tColor = Val(FrmSEE6.Credit.Text)
                    tMensure = Val(FrmSEE6.VChange.Text)
                    SolD = CDbl(SolNet.Text)
                    SolPay = CDbl(SolNet.Text)
                    PCash = 0
                    PCredit = SolD
                    PDebit = 0
                    PayE = "Credit"
                    Payment = 0
                    Call Ins_To_Flex2()
                    Call S_Save(False)
                Else
                    ' A mixed split keeps PayE and the account the dialog returned. Cash is
                    ' reduced by the change before saving, so S_Save's mixed branch records what
                    ' was kept.
                    SCode = FrmSEE6.SCode
                    NumCode = FrmSEE6.NumCode
                    SName.Text = FrmSEE6.SName.Text
                    Customer.Text = FrmSEE6.Customer
                    PCash = Val(FrmSEE6.Cash.Text)
                    PCredit = Val(FrmSEE6.Credit.Text)
                    PDebit = Val(FrmSEE6.Debit.Text)
                    Payment = Val(FrmSEE6.Cash.Text)
                    tMensure = Val(FrmSEE6.VChange.Text)
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    SolD = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    ' Example: net 100, cash 70, credit 40 and change 10 give tColor 110 and PCash
                    ' 60. S_Save then sets SolD to 60 + 40 = 100 and Payment to 60.
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    Call Ins_To_Flex2()
                    Call S_Save(False)
                    ' After the save, the amounts are reset to the dialog's entries, so later
                    ' reads see the tendered cash, not the net cash.
                    PCash = Val(FrmSEE6.Cash.Text)
                    PCredit = Val(FrmSEE6.Credit.Text)
                    PDebit = Val(FrmSEE6.Debit.Text)
                End If

                ' Only OK prints, so Yes saves the split without a receipt.
                If i = 1 Then
                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim PrintDoc = New PrintDocument()
                        If Users_Check(35) Then
                            PrintDoc.PrinterSettings.PrinterName = Users_Text01
                            For J As Double = 1 To Val(FrmSEE6.CPrint.Text)
                                AddHandler PrintDoc.PrintPage, AddressOf PrintPageHandler1
                                PrintDoc.Print()
                                RemoveHandler PrintDoc.PrintPage, AddressOf PrintPageHandler1
                            Next
                        End If
                        PrintDoc.PrinterSettings.PrinterName = Users_Text01
                        For J As Double = 1 To Val(FrmSEE6.CPrint.Text)
                            AddHandler PrintDoc.PrintPage, AddressOf PrintPageHandler2
                            PrintDoc.Print()
                            RemoveHandler PrintDoc.PrintPage, AddressOf PrintPageHandler2
                        Next
                    End If
                End If
            ElseIf i = 2 Then
                '<Garsarex28/02/2010>
                Call Ins_To_Flex2()
                Send = False
                Ok = False
                Call SS_Save()
                '</Garsarex28/02/2010>
            End If
            Call Open_Pole()
            FrmSEE6.Dispose()
        End If

        BBarCode.Focus()
    End Sub
    Private Sub Garsarex()
        On Error Resume Next
        ' A CPay of -1 locks editing unless right 110 is held; right 0 also lifts the date limit
        ' below.
        If CPay = -1 And Not Users_CheckL(110) Then New_Edit(18) = False
        If Not Users_CheckL(0) And New_Edit(18) And Val(Users_Text03) > 0 Then
            Dim D As Date = SDate.Value
            ' Editing stays open for Users_Text03 days counting the sale day. For example, a value
            ' of 3 on a sale dated the 1st makes D the 3rd, and from the 4th on editing is locked.
            D = DateAdd("D", Val(Users_Text03) - 1, D)
            If Now.Date > D Then
                New_Edit(18) = False
            End If
        End If
        Audit.Enabled = Users_CheckL(106)

        ' On a sent invoice the save buttons follow the edit right. Setting 88 also locks the
        ' payment buttons once anything has been paid; on an unsent invoice they follow right 103.
        If Send Then
            CmdCash.Enabled = New_Edit(18)
            CmdCredit.Enabled = New_Edit(18)
            CmdAccount.Enabled = New_Edit(18)
            CmdDraftSave.Enabled = New_Edit(18)
            If Users_EmpChk(88) And Not SolPay = 0 Then
                CmdCash.Enabled = False
                CmdCredit.Enabled = False
                CmdAccount.Enabled = False
            End If
        Else
            CmdCash.Enabled = Users_CheckL(103)
            CmdCredit.Enabled = Users_CheckL(103)
            CmdAccount.Enabled = Users_CheckL(103)
            CmdDraftSave.Enabled = Users_CheckL(103)
        End If

        CmdBillPrint.Enabled = Users_CheckL(105)
        CmdPrint.Enabled = Users_CheckL(105) 'News 14/09/2013
        CmdNew.Enabled = Users_CheckL(103)
        EditAC.Enabled = Users_EmpChk(12)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)

        ' Draft saving is never left on for a sent invoice.
        If CmdDraftSave.Enabled Then CmdDraftSave.Enabled = Not Send

        ' With no record number, there is nothing saved to print.
        If NumRec = 0 Then CmdPrint.Enabled = False

        SolH.ReadOnly = Not Users_EmpChk(90) '<Garsarex09/03/2010>
        MVAT.ReadOnly = Not Users_EmpChk(90) '<Garsarex09/03/2010>
        SolOther.ReadOnly = Not Users_EmpChk(90) '<Garsarex01/03/2010>


        ' These checks can only turn off a button that is already on; they never turn one on.
        If CmdAddOrder.Enabled Then CmdAddOrder.Enabled = Users_EmpChk(81)
        If CmdInvList.Enabled Then CmdInvList.Enabled = Users_EmpChk(82)
        If CmdDraftList.Enabled Then CmdDraftList.Enabled = Users_EmpChk(83)

        If CmdAccount.Enabled Then CmdAccount.Enabled = Users_EmpChk(84) '<Garsarex25/08/2009>
        If CmdCustomer.Enabled Then CmdCustomer.Enabled = Users_EmpChk(85) '<Garsarex10/09/2009>
        NumInv.ReadOnly = Not Users_CheckL(0)
    End Sub
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            ' Rows with an empty column 2 are ignored, so blank grid lines change no totals.
            If .Item(2, Row).Value <> "" Then
                ' Without setting 11, column 9 is column 7 times column 8; editing column 9
                ' instead derives column 8. For example, 3 and 4 give 12, and typing 12 with
                ' column 7 at 3 sets column 8 back to 4.
                If (Col = 7 Or Col = 8) And Not Users_Check(11) Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits) '<Garsarex29/08/2011>
                ElseIf Col = 9 And Not Val(.Item(7, Row).Value) = 0 And Not Users_Check(11) Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits) '<Garsarex01/09/2011>
                End If

                ' Editing column 13 derives the unit value in column 12 by dividing by the
                ' quantity column. With a zero divisor, it falls through and recomputes column 13.
                If Col = 13 And Not Val(.Item(8, Row).Value) = 0 And Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)

                ElseIf Col = 13 And Not Val(.Item(9, Row).Value) = 0 And Not Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    If Users_Check(11) Then
                        ' The line total is quantity times column 12, less column 10 percent under
                        ' setting 20. For example, 12 * 5 = 60 with 10 percent gives 54.
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If

                    If Users_Check(20) Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                    End If
                End If
                ' Free items are added by Add_Free_Item with setting 11 and by Add_Free_Item11
                ' without it, once the quantity columns are positive.
                If Users_Check(19) And Val(.Item(8, Row).Value) > 0 And (Col = 3 Or Col = 8) And Users_Check(11) Then
                    Call Add_Free_Item(NumRec, DG1, SCode)
                ElseIf Users_Check(19) And (Col = 3 Or Col = 7 Or Col = 8 Or Col = 9) And (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Not Users_Check(11) Then
                    Call Add_Free_Item11(NumRec, DG1, SCode)
                End If

                ' Both totals are refreshed before the display reads SolNet.
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
                If Users_ACC_T_Pole = 1 And Not Users_ACC_T_ComPort = "" Then
                    Dim T As String = ""
                    If Users_ACC_T_Currency = "" Then
                        ' The first pole line is a blank label field of MaxChar - 10 spaces, then
                        ' the currency or two spaces, then the price right-aligned in 8
                        ' characters.
                        T = T.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        T = T.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If

                    If Audit.Checked And Not Val(MVAT.Text) = 0 And Not Users_Check(20) And Users_Check(5) Then
                        T = T & Format(Math.Round(Val(.Item(12, Row).Value) + (Val(.Item(12, Row).Value) * Val(.Item(11, Row).Value) / 100), Users_Digits), "0.00").PadLeft(8)
                    ElseIf Audit.Checked And Not Val(MVAT.Text) = 0 And Users_Check(20) And Users_Check(5) Then
                        ' With the audit box checked, non-zero VAT and setting 5, the shown price
                        ' includes column 11 VAT. Under setting 20 it is applied after the column
                        ' 10 discount; for example, 100 less 10 percent is 90, plus 15 percent is
                        ' 103.50.
                        T = T & Format(Math.Round(Val(.Item(12, Row).Value) - Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value) / 100 + (Val(.Item(12, Row).Value) - Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value) / 100) * Val(.Item(11, Row).Value) / 100, Users_Digits), "0.00").PadLeft(8)
                    ElseIf Users_Check(20) Then
                        T = T & Format(Math.Round(Val(.Item(12, Row).Value) - Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits), "0.00").PadLeft(8)
                    Else
                        T = T & Format(Math.Round(Val(.Item(12, Row).Value), Users_Digits), "0.00").PadLeft(8)
                    End If

                    Pole.Write(T)

                    ' The second line right-aligns the total caption, cut to MaxChar - 10
                    ' characters, ahead of the net amount.
                    T = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                    If Users_ACC_T_Currency = "" Then
                        T = T.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        T = T.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    T = T & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                    Pole.Write(T)
                End If
                ' The second screen is used only when the pole option is on and more than one
                ' screen is attached.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then 'News 25/03/2014
                    Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If
        End With
    End Sub
End Class
