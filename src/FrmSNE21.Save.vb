' Saves the invoice shown in this form and handles the payment, printing and button-state steps
' that follow a save. Save calls Ins_To_Flex2 and then S_Save. S_Save checks the account and
' total, splits the amount into PCash, PCredit and Payment according to PayE, gets an invoice
' number when one is missing, and calls SS_Save and Majed. Once a sent invoice is saved, Save
' opens the payment dialog for its PayE, prints copies, and may save again with a new split or
' with Send set False. Majed enables buttons from permissions and the edit window. Sum_Qty
' recalculates one DG1 row and updates the pole display and second screen.
Imports ADODB
Imports System.Drawing.Printing
Imports System.IO.Ports 'استدعاء مكتبة الباور

Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean)
        ' Every failing statement is skipped, so a bad conversion leaves the previous value in
        ' place instead of stopping the save.
        On Error Resume Next
        ' Open_Net is paired with Close_Net at the end, which runs on every path, including the
        ' rejected ones.
        Call Open_Net()
        ' A missing account code or a zero Total rejects the save with Ok False. Total is the DG1
        ' column 13 sum built by SumNumbers.
        If SCode = "" Then
            MsgBox("You cannot save, without the account entry", vbExclamation, STitle)
            Ok = False
            BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("You cannot save, without invoice value", vbExclamation, STitle)
            Ok = False
            BBarCode.Focus()
        Else
            ' Cash puts the whole SolNet into PCash and Payment, and Credit puts it into PCredit
            ' with Payment 0. Any other PayE keeps the PCash and PCredit the caller already set.
            ' For example, PCash 30, PCredit 20.456 and Users_Digits 2 give SolD 50.46.
            If PayE = "Cash" Then
                SolD = SolNet.Text
                SolPay = SolD
                Payment = SolD
                PCash = SolD
                PCredit = 0
                PDebit = 0
            ElseIf PayE = "Credit" Then
                SolD = SolNet.Text
                SolPay = SolD
                Payment = 0
                PCash = 0
                PCredit = SolD
                PDebit = 0
            Else
                ' The mixed branch of Save's Debit case reaches here with PayE still "Debit" and
                ' PCash already reduced by the change.
                SolD = Math.Round(PCash + PCredit, Users_Digits)
                SolPay = SolD
                Payment = PCash
            End If
            ' A sent invoice with no number gets one before the Ok check, so the check below then
            ' goes to Is_Older. "Shift 4" uses Read_NumB_Stock_F and the other payment types use
            ' Read_Send_NumB_Stock_F.
            If Trim(NumInv.Text) = "" And Send = True Then
                If TPay.Text = "Shift 4" Then
                    Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Call Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                End If
            End If
            ' An empty number counts as new. Otherwise Is_Older sets Ok.
            If Trim(NumInv.Text) = "" Then
                Ok = True
            Else
                Call Is_Older()
            End If
            ' When Ok is False, the number is read again, using the Send variant for sent
            ' invoices. PayTime is refreshed too, except for "Shift 4".
            If Ok = False And Send = False Then
                If TPay.Text = "Shift 4" Then
                    Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Call Read_NumB_Stock_F("8", NumB, "")
                    Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            ElseIf Ok = False And Send = True Then
                If TPay.Text = "Shift 4" Then
                    Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Call Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                    Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            ' From here on, Ok True tells Save that the checks above passed, whatever Is_Older
            ' left in it, and SS_Save sets it False when the save fails.
            Ok = True
            ' SS_Save runs with Ok True, and everything after it relies on the Ok it leaves.
            Call SS_Save()
            ' Majed runs after the save because its button rules depend on Send and SolPay.
            Call Majed()
            If Ok Then Is_Save(18) = True
            BBarCode.Focus()
            ' Save's Debit re-saves pass IsRef False, so Ref runs only from the outer call.
            If IsRef And Ok Then
                Call Ref(1)
                Call Ref(2)
            End If
        End If
        Call Close_Net()
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Saves first. Only a successful save of a sent invoice goes on to a payment dialog, and which
    ''' dialog opens depends on PayE.
    ''' </summary>
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        ' Ins_To_Flex2 runs before every save call in this file.
        Call Ins_To_Flex2()
        Call S_Save(IsRef)
        If Ok = True And Send = True And PayE = "Cash" Then
            Dim FrmSEE2 As New FrmSEE2
            ' tColor and tMensure are set before each print here. CmdBillPrint_Click sets both to
            ' 0 before it prints with the same handler.
            tColor = SolNet.Text
            ' The pole display is closed while the modal dialog is open and reopened afterwards,
            ' whatever the dialog returns.
            Call Close_Pole()
            ' A result of 1 prints and reports the change. A result of 2 saves again with Send and
            ' Ok False.
            i = FrmSEE2.ShowDialog(Me)
            If i = 1 Then
                ' Printing happens only when a printer is installed. With Users_Check(35),
                ' PrintPageHandler1 copies print first, then PrintPageHandler2 copies, each CPrint
                ' times. A blank or non-numeric CPrint gives 0 copies.
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim pDoc1 As New Printing.PrintDocument
                    tColor = FrmSEE2.SolD.Text
                    tMensure = FrmSEE2.Balance.Text
                    If Users_Check(35) = True Then
                        Dim xc As Double
                        pDoc1.PrinterSettings.PrinterName = Users_Text01
                        For xc = 1 To Val(FrmSEE2.CPrint.Text)
                            ' The handler is attached just for one Print call and then detached,
                            ' so each job raises exactly one handler.
                            AddHandler pDoc1.PrintPage, AddressOf PrintPageHandler1
                            pDoc1.Print()
                            RemoveHandler pDoc1.PrintPage, AddressOf PrintPageHandler1
                        Next xc
                    End If
                    Dim X1 As Double
                    pDoc1.PrinterSettings.PrinterName = Users_Text01
                    For X1 = 1 To Val(FrmSEE2.CPrint.Text)
                        AddHandler pDoc1.PrintPage, AddressOf PrintPageHandler2
                        pDoc1.Print()
                        RemoveHandler pDoc1.PrintPage, AddressOf PrintPageHandler2
                    Next X1
                End If
                ' The required, received and change values are shown only when there is change to
                ' give.
                If Val(FrmSEE2.Balance.Text) <> 0 Then MsgBox("Required Value : " & Val(FrmSEE2.SolNet.Text) & vbCr & "Received Value : " & Val(FrmSEE2.SolD.Text) & vbCr & "Change Value : " & Val(FrmSEE2.Balance.Text), MsgBoxStyle.Exclamation, STitle)
            ElseIf i = 2 Then
                ' The invoice that was just saved as sent is written again through SS_Save with
                ' Send False.
                Send = False
                Ok = False
                Call SS_Save()
            End If
            Call Open_Pole()
            FrmSEE2.Dispose()
        ElseIf Ok = True And Send = True And PayE = "Credit" Then
            Dim FrmSEE5 As New FrmSEE5
            tColor = SolNet.Text
            Call Close_Pole()
            ' Credit has no change amount, so tMensure is 0 before the dialog opens.
            tMensure = 0
            i = FrmSEE5.ShowDialog(Me)
            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim pDoc1 As New Printing.PrintDocument
                    If Users_Check(35) = True Then
                        Dim xc As Double
                        pDoc1.PrinterSettings.PrinterName = Users_Text01
                        For xc = 1 To Val(FrmSEE5.CPrint.Text)
                            AddHandler pDoc1.PrintPage, AddressOf PrintPageHandler1
                            pDoc1.Print()
                            RemoveHandler pDoc1.PrintPage, AddressOf PrintPageHandler1
                        Next xc
                    End If
                    Dim X1 As Double
                    pDoc1.PrinterSettings.PrinterName = Users_Text01
                    For X1 = 1 To Val(FrmSEE5.CPrint.Text)
                        AddHandler pDoc1.PrintPage, AddressOf PrintPageHandler2
                        pDoc1.Print()
                        RemoveHandler pDoc1.PrintPage, AddressOf PrintPageHandler2
                    Next X1
                End If
            ElseIf i = 2 Then
                Send = False
                Ok = False
                Call SS_Save()
            End If
            Call Open_Pole()
            FrmSEE5.Dispose()
        ElseIf Ok = True And Send = True And PayE = "Debit" Then
            Dim FrmSEE6 As New FrmSEE6
            tColor = SolNet.Text
            Call Close_Pole()
            ' FrmSEE6 receives the account, net amount and current split so the user can edit
            ' them.
            FrmSEE6.SCode = SCode
            FrmSEE6.SolNet.Text = tColor
            FrmSEE6.Cash.Text = PCash
            FrmSEE6.Credit.Text = PCredit
            FrmSEE6.SName.Text = SName.Text
            FrmSEE6.Customer = Customer.Text
            tMensure = 0
            i = FrmSEE6.ShowDialog(Me)
            ' Both OK and Yes save the result, but only a result of 1 prints below, so Yes saves
            ' without printing.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                ' When only Cash is non-zero, the invoice is saved again as a plain Cash sale and
                ' PayE becomes "Cash".
                If Val(FrmSEE6.Cash.Text) <> 0 And Val(FrmSEE6.Credit.Text) = 0 And Val(FrmSEE6.Debit.Text) = 0 Then
                    tColor = Val(FrmSEE6.Cash.Text)
                    tMensure = Val(FrmSEE6.VChange.Text)
                    SolD = SolNet.Text
                    SolPay = SolNet.Text
                    PCash = SolD
                    PCredit = 0
                    PDebit = 0
                    PayE = "Cash"
                    Payment = SolD
                    Call Ins_To_Flex2()
                    Call S_Save(False)
                ElseIf Val(FrmSEE6.Cash.Text) = 0 And Val(FrmSEE6.Credit.Text) <> 0 And Val(FrmSEE6.Debit.Text) = 0 Then
                    tColor = Val(FrmSEE6.Credit.Text)
                    tMensure = Val(FrmSEE6.VChange.Text)
                    SolD = SolNet.Text
                    SolPay = SolNet.Text
                    PCash = 0
                    PCredit = SolD
                    PDebit = 0
                    PayE = "Credit"
                    Payment = 0
                    Call Ins_To_Flex2()
                    Call S_Save(False)
                Else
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
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    Call Ins_To_Flex2()
                    Call S_Save(False)
                    ' After the save, the split goes back to the values entered in the dialog,
                    ' before the change was removed.
                    PCash = Val(FrmSEE6.Cash.Text)
                    PCredit = Val(FrmSEE6.Credit.Text)
                    PDebit = Val(FrmSEE6.Debit.Text)
                End If
                If i = 1 Then
                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim pDoc1 As New Printing.PrintDocument
                        If Users_Check(35) = True Then
                            Dim xc As Double
                            pDoc1.PrinterSettings.PrinterName = Users_Text01
                            For xc = 1 To Val(FrmSEE6.CPrint.Text)
                                AddHandler pDoc1.PrintPage, AddressOf PrintPageHandler1
                                pDoc1.Print()
                                RemoveHandler pDoc1.PrintPage, AddressOf PrintPageHandler1
                            Next xc
                        End If
                        Dim X1 As Double
                        pDoc1.PrinterSettings.PrinterName = Users_Text01
                        For X1 = 1 To Val(FrmSEE6.CPrint.Text)
                            AddHandler pDoc1.PrintPage, AddressOf PrintPageHandler2
                            pDoc1.Print()
                            RemoveHandler pDoc1.PrintPage, AddressOf PrintPageHandler2
                        Next X1
                    End If
                End If
            ElseIf i = 2 Then
                ' Ins_To_Flex2 runs again here before SS_Save, because this path skips S_Save.
                Call Ins_To_Flex2()
                Send = False
                Ok = False
                Call SS_Save()
            End If
            Call Open_Pole()
            FrmSEE6.Dispose()
        End If
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Sets which buttons and fields are usable, from user permissions, Send, SolPay and the
    ''' invoice date.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        ' Without permission 110, CPay -1 blocks editing.
        If CPay = -1 And Users_CheckL(110) = False Then New_Edit(18) = False
        ' Without permission 0, an invoice can be edited for Users_Text03 days, counting its own
        ' date. For example, a limit of 3 from day 1 ends on day 3, so on day 4 New_Edit(18)
        ' becomes False.
        If Users_CheckL(0) = False And New_Edit(18) = True Then
            If Val(Users_Text03) > 0 Then
                Dim xDate As Date = SDate.Value
                xDate = DateAdd("D", Val(Users_Text03) - 1, xDate)
                Dim Nw As Date
                Nw = Now
                If Nw.Date > xDate Then
                    New_Edit(18) = False
                End If
            End If
        End If
        Audit.Enabled = Users_CheckL(106)
        ' Before sending, the save buttons follow permission 103. After sending, they follow
        ' New_Edit(18), and Users_EmpChk(88) with any paid amount locks the payment buttons.
        If Send = False Then
            CmdCash.Enabled = Users_CheckL(103)
            CmdCredit.Enabled = Users_CheckL(103)
            CmdAccount.Enabled = Users_CheckL(103)
            CmdDraftSave.Enabled = Users_CheckL(103)
        Else
            CmdCash.Enabled = New_Edit(18)
            CmdCredit.Enabled = New_Edit(18)
            CmdAccount.Enabled = New_Edit(18)
            CmdDraftSave.Enabled = New_Edit(18)
            If Users_EmpChk(88) = True And SolPay <> 0 Then
                CmdCash.Enabled = False
                CmdCredit.Enabled = False
                CmdAccount.Enabled = False
            End If
        End If
        CmdBillPrint.Enabled = Users_CheckL(105)
        CmdPrint.Enabled = Users_CheckL(105)
        CmdNew.Enabled = Users_CheckL(103)
        EditAC.Enabled = Users_EmpChk(12)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)
        ' Draft save is turned off for a sent invoice after both branches above.
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = Not Send
        If NumRec = 0 Then CmdPrint.Enabled = False
        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)
        ' These checks can only disable a button. A button that is already disabled stays
        ' disabled.
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        If CmdInvList.Enabled = True Then CmdInvList.Enabled = Users_EmpChk(82)
        If CmdDraftList.Enabled = True Then CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        If CmdCustomer.Enabled = True Then CmdCustomer.Enabled = Users_EmpChk(85)
        NumInv.ReadOnly = Not Users_CheckL(0)
    End Sub


    ''' <summary>
    ''' Recalculates the row that was edited in DG1, then refreshes totals and shows the row price
    ''' on the pole and the second screen.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            ' Rows with no code in column 2 are left unchanged.
            If .Item(2, Row).Value <> "" Then
                ' Without Users_Check(11), column 9 is column 7 times column 8, for example 3 ×
                ' 2.5 = 7.5. Editing column 9 gives column 8 back as column 9 divided by column 7.
                If (Col = 7 Or Col = 8) And Not Users_Check(11) Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                ElseIf (Col = 9) And Val(.Item(7, Row).Value) <> 0 And Not Users_Check(11) Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                End If
                ' Editing the total in column 13 gives the unit price in column 12, using column 8
                ' or 9 as the quantity. Otherwise the total is quantity times price, less the
                ' column 10 percent when Users_Check(20) is set. For example, 4 × 10 with 5% gives
                ' 38.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Not Users_Check(11) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    If Users_Check(11) Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If
                    If Users_Check(20) = True Then .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits)
                End If
                ' Free items are added only when Users_Check(19) is set and a quantity column or
                ' the code changed. The mode picks which routine is used.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And (Col = 2 Or Col = 8) And Users_Check(11) = True Then
                    Call Add_Free_Item(NumRec, DG1, SCode)
                ElseIf Users_Check(19) = True And (Col = 2 Or Col = 7 Or Col = 8 Or Col = 9) And (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Not Users_Check(11) Then
                    Call Add_Free_Item11(NumRec, DG1, SCode)
                End If
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)
                Dim T As String
                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    T = ""
                    If Users_ACC_T_Currency = "" Then
                        T = T.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        T = T.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    If Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                        T = T & Format(Math.Round(Val(.Item(12, Row).Value) + (Val(.Item(12, Row).Value) * Val(.Item(11, Row).Value) / 100), Users_Digits), "0.00").PadLeft(8)
                    ElseIf Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                        T = T & Format(Math.Round(Val(.Item(12, Row).Value) - (Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value) / 100) + (((Val(.Item(12, Row).Value) - (Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value) / 100)) * Val(.Item(11, Row).Value)) / 100), Users_Digits), "0.00").PadLeft(8)
                    ElseIf Users_Check(20) = True Then
                        T = T & Format(Math.Round(Val(.Item(12, Row).Value) - (Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value) / 100), Users_Digits), "0.00").PadLeft(8)
                    Else
                        T = T & Format(Math.Round(Val(.Item(12, Row).Value), Users_Digits), "0.00").PadLeft(8)
                    End If
                    Pole.Write(T)
                    T = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                    If Users_ACC_T_Currency = "" Then
                        T = T.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        T = T.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    T = T & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                    Pole.Write(T)
                End If
                ' The second screen is updated only when more than one screen is attached.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If
        End With
    End Sub

End Class
