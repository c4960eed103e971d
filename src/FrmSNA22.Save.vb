' Stores the current sale and handles what follows it. S_Save checks for an account and a non-zero
' total and fills the shared payment fields (SolD, SolPay, Payment, PCash, PCredit, PDebit) from
' PayE. It then obtains an invoice number when needed and calls SS_Save and Majed between Open_Net
' and Close_Net, leaving its outcome in Ok. Save runs Ins_To_Flex2 and S_Save; for a sent sale it
' then shows the payment dialog matching PayE, prints receipts, or on result 2 saves again as
' unsent. Majed sets control availability from permissions, and Sum_Qty recalculates one DG1 row,
' the totals and the customer displays.
Imports System.IO.Ports
Imports System.Threading.Thread
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Windows.Forms.DataGridView
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    Private Sub S_Save(ByVal IsRef As Boolean)
        ' Any runtime error goes to S_Save_Err, which clears Ok and still closes the connection,
        ' so callers see a failed save instead of an exception.
        On Error GoTo S_Save_Err
        Open_Net()
        ' Both guards set Ok False, which makes every follow-up branch in Save skip.
        If SCode = "" Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الحساب", MsgBoxStyle.Exclamation, STitle)
            Ok = False : BBarCode.Focus()
        ElseIf Val(Total.Text) = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون قيمة للفاتورة", MsgBoxStyle.Exclamation, STitle)
            Ok = False : BBarCode.Focus()
        Else
            ' Cash puts all of SolNet into cash, and Credit puts it all into credit with Payment
            ' 0. Any other PayE keeps the PCash and PCredit already set and totals them; e.g. 50
            ' cash and 30.25 credit give SolD 80.25.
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
                PCredit = SolD : PDebit = 0
            Else
                SolD = Math.Round(PCash + PCredit, Users_Digits)
                SolPay = SolD : Payment = PCash
            End If
            ' A sent sale without a number gets one before saving. The TPay value "وردية 4" reads
            ' its number through Read_NumB_Stock_F with a different key from other sales.
            If Trim(NumInv.Text) = "" And Send = True Then
                If TPay.Text = "وردية 4" Then
                    Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                End If
            End If
            ' With no number, Ok is forced True. Otherwise Is_Older runs, and the Ok it leaves
            ' decides whether a number is read again below.
            If Trim(NumInv.Text) = "" Then
                Ok = True
            Else
                Is_Older()
            End If

            ' Outside that TPay value, both branches also refresh PayTime. Unsent sales read with
            ' an empty number, while sent ones use Read_Send_NumB_Stock_F.
            If Ok = False And Send = False Then
                If TPay.Text = "وردية 4" Then
                    Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Read_NumB_Stock_F("8", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If

            ElseIf Ok = False And Send = True Then
                If TPay.Text = "وردية 4" Then
                    Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            ' Ok is reset to True so that only SS_Save or an error can clear it before Is_Save(18)
            ' is marked.
            Ok = True
            SS_Save()
            Majed()
            If Ok Then Is_Save(18) = True
            BBarCode.Focus()
            ' On a single-line If, both Ref calls run only when IsRef and Ok are True.
            If IsRef = True And Ok Then Ref(1) : Ref(2)
        End If
        Close_Net() : BBarCode.Focus()
        Exit Sub
S_Save_Err:
        Ok = False
        Resume S_Save_End
S_Save_End:
        On Error Resume Next
        Close_Net() : BBarCode.Focus()
    End Sub
    Private Sub Save(ByVal IsRef As Boolean)
        ' Errors are ignored here, and the Ok left by S_Save decides which follow-up runs. A
        ' failed save shows no dialog.
        On Error Resume Next
        Ins_To_Flex2() : S_Save(IsRef)
        If Ok = True And Send = True And PayE = "Cash" Then
            Dim SEA2 As New FrmSEA2
            ' tColor takes the amount due, and the pole display stays closed while the modal
            ' dialog is open. Open_Pole reopens it after every result.
            tColor = SolNet.Text : Close_Pole()
            ' Result 1 prints receipts. Result 2 turns the sale back to unsent by saving again
            ' with Send and Ok False. Any other result leaves the stored sale as it is.
            i = SEA2.ShowDialog(Me)
            If i = 1 Then
                ' Nothing prints when no printer is installed. Otherwise each handler prints
                ' CPrint times to Users_Text01, with PrintPageHandler1 first only under
                ' Users_Check(35); e.g. CPrint 2 gives four jobs with that flag and two without,
                ' and a blank or zero CPrint prints nothing.
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim pd As New System.Drawing.Printing.PrintDocument
                    tColor = SEA2.SolD.Text : tMensure = SEA2.Balance.Text
                    If Users_Check(35) = True Then
                        pd.PrinterSettings.PrinterName = Users_Text01
                        For Z As Double = 1 To Val(SEA2.CPrint.Text)
                            ' The handler is attached and detached around each Print, so repeated
                            ' jobs never have it wired more than once.
                            AddHandler pd.PrintPage, AddressOf PrintPageHandler1
                            pd.Print() : RemoveHandler pd.PrintPage, AddressOf PrintPageHandler1
                        Next Z
                    End If
                    pd.PrinterSettings.PrinterName = Users_Text01
                    For Z As Double = 1 To Val(SEA2.CPrint.Text)
                        AddHandler pd.PrintPage, AddressOf PrintPageHandler2
                        pd.Print() : RemoveHandler pd.PrintPage, AddressOf PrintPageHandler2
                    Next Z
                End If
                If Val(SEA2.Balance.Text) <> 0 Then
                    MsgBox("المبلغ المطلوب : " & Val(SEA2.SolNet.Text) & vbCr & "المبلغ المقبوض : " & Val(SEA2.SolD.Text) & vbCr & "المبلغ المرتجع : " & Val(SEA2.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If
            ElseIf i = 2 Then
                Send = False : Ok = False : SS_Save()
            End If
            Open_Pole()
            SEA2.Dispose()
        ElseIf Ok = True And Send = True And PayE = "Credit" Then
            Dim SEA5 As New FrmSEA5
            tColor = SolNet.Text : Close_Pole()
            ' Credit sales give no change, so tMensure is zeroed before the dialog.
            tMensure = 0
            i = SEA5.ShowDialog(Me)
            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    Dim pd As New System.Drawing.Printing.PrintDocument
                    If Users_Check(35) = True Then
                        pd.PrinterSettings.PrinterName = Users_Text01
                        For Z As Double = 1 To Val(SEA5.CPrint.Text)
                            AddHandler pd.PrintPage, AddressOf PrintPageHandler1
                            pd.Print() : RemoveHandler pd.PrintPage, AddressOf PrintPageHandler1
                        Next Z
                    End If
                    pd.PrinterSettings.PrinterName = Users_Text01
                    For Z As Double = 1 To Val(SEA5.CPrint.Text)
                        AddHandler pd.PrintPage, AddressOf PrintPageHandler2
                        pd.Print() : RemoveHandler pd.PrintPage, AddressOf PrintPageHandler2
                    Next Z
                End If
            ElseIf i = 2 Then
                Send = False : Ok = False : SS_Save()
            End If
            Open_Pole()
            SEA5.Dispose()
        ElseIf Ok = True And Send = True And PayE = "Debit" Then
            Dim SEA6 As New FrmSEA6
            tColor = SolNet.Text : Close_Pole()
            ' SEA6 is preloaded with the account, the amount due, the current cash and credit
            ' split and the customer.
            SEA6.SCode = SCode
            SEA6.SolNet.Text = tColor
            SEA6.Cash.Text = PCash
            SEA6.Credit.Text = PCredit
            SEA6.SName.Text = SName.Text
            SEA6.Customer = Customer.Text : tMensure = 0
            i = SEA6.ShowDialog(Me)
            ' OK and Yes both store the sale, but only result 1 prints.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                ' A split that is all cash or all credit is stored again as a plain Cash or Credit
                ' sale for the full SolNet. tColor keeps the tendered amount and tMensure the
                ' change.
                If Val(SEA6.Cash.Text) <> 0 And Val(SEA6.Credit.Text) = 0 And Val(SEA6.Debit.Text) = 0 Then
                    tColor = Val(SEA6.Cash.Text) : tMensure = Val(SEA6.VChange.Text)
                    SolD = SolNet.Text : SolPay = SolNet.Text : PCash = SolD : PCredit = 0 : PDebit = 0 : PayE = "Cash" : Payment = SolD
                    Ins_To_Flex2() : S_Save(False)
                ElseIf Val(SEA6.Cash.Text) = 0 And Val(SEA6.Credit.Text) <> 0 And Val(SEA6.Debit.Text) = 0 Then
                    tColor = Val(SEA6.Credit.Text) : tMensure = Val(SEA6.VChange.Text)
                    SolD = SolNet.Text : SolPay = SolNet.Text
                    PCash = 0 : PCredit = SolD : PDebit = 0 : PayE = "Credit" : Payment = 0
                    Ins_To_Flex2() : S_Save(False)
                Else
                    ' A mixed split also takes the account chosen in SEA6, and change is taken out
                    ' of cash for the save. E.g. cash 100, credit 50 and change 10 give tColor
                    ' 150, SolD and SolPay 140 and PCash 90; S_Save's other-PayE branch then
                    ' totals 90 + 50 = 140 again.
                    SCode = SEA6.SCode : NumCode = SEA6.NumCode
                    SName.Text = SEA6.SName.Text : Customer.Text = SEA6.Customer
                    PCash = Val(SEA6.Cash.Text) : PCredit = Val(SEA6.Credit.Text) : PDebit = Val(SEA6.Debit.Text)
                    Payment = Val(SEA6.Cash.Text) : tMensure = Val(SEA6.VChange.Text)
                    tColor = Math.Round(PCash + PCredit, Users_Digits)
                    SolD = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)
                    Ins_To_Flex2() : S_Save(False)
                    ' After the save, PCash, PCredit and PDebit return to the dialog values, so
                    ' the reduced cash is used only for storing.
                    PCash = Val(SEA6.Cash.Text) : PCredit = Val(SEA6.Credit.Text) : PDebit = Val(SEA6.Debit.Text)
                End If
                If i = 1 Then
                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim pd As New System.Drawing.Printing.PrintDocument
                        If Users_Check(35) = True Then
                            pd.PrinterSettings.PrinterName = Users_Text01
                            For Z As Double = 1 To Val(SEA6.CPrint.Text)
                                AddHandler pd.PrintPage, AddressOf PrintPageHandler1
                                pd.Print() : RemoveHandler pd.PrintPage, AddressOf PrintPageHandler1
                            Next Z
                        End If
                        pd.PrinterSettings.PrinterName = Users_Text01
                        For Z As Double = 1 To Val(SEA6.CPrint.Text)
                            AddHandler pd.PrintPage, AddressOf PrintPageHandler2
                            pd.Print() : RemoveHandler pd.PrintPage, AddressOf PrintPageHandler2
                        Next Z
                    End If
                End If
            ElseIf i = 2 Then
                ' Unlike the Cash and Credit branches, this unsend path runs Ins_To_Flex2 first.
                Ins_To_Flex2() : Send = False : Ok = False : SS_Save()
            End If
            Open_Pole()
            SEA6.Dispose()
        End If
        BBarCode.Focus()
    End Sub
    Private Sub Majed()
        On Error Resume Next
        ' New_Edit(18) is only ever narrowed here: CPay -1 without Users_CheckL(110) blocks
        ' editing.
        If CPay = -1 And Users_CheckL(110) = False Then New_Edit(18) = False
        ' Without Users_CheckL(0), editing is allowed for Users_Text03 days, with the invoice date
        ' as day one. E.g. with 3, an invoice dated day D stays editable through D+2 and is locked
        ' from D+3.
        If Users_CheckL(0) = False And New_Edit(18) = True And Val(Users_Text03) > 0 Then
            Dim D = SDate.Value
            D = DateAdd("D", Val(Users_Text03) - 1, D)
            If Now.Date > D Then New_Edit(18) = False
        End If
        Audit.Enabled = Users_CheckL(106)
        ' A sent sale enables its payment and draft buttons only while it is still editable, and
        ' Users_EmpChk(88) also blocks paying again once SolPay is non-zero. An unsent sale
        ' depends on Users_CheckL(103) alone.
        If Send = True Then
            CmdCash.Enabled = New_Edit(18)
            CmdCredit.Enabled = New_Edit(18)
            CmdAccount.Enabled = New_Edit(18)
            CmdDraftSave.Enabled = New_Edit(18)
            If Users_EmpChk(88) = True And SolPay <> 0 Then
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
        CmdPrint.Enabled = Users_CheckL(105)
        CmdNew.Enabled = Users_CheckL(103)
        EditAC.Enabled = Users_EmpChk(12)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)
        If CmdDraftSave.Enabled = True Then CmdDraftSave.Enabled = Not Send
        ' Printing needs a stored record, so NumRec 0 disables it.
        If NumRec = 0 Then
            CmdPrint.Enabled = False
        End If
        SolH.ReadOnly = Not Users_EmpChk(90) : MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)
        ' These checks can only disable a button that is already enabled, never enable one, so
        ' they add to the rules above.
        If CmdAddOrder.Enabled = True Then CmdAddOrder.Enabled = Users_EmpChk(81)
        If CmdInvList.Enabled = True Then CmdInvList.Enabled = Users_EmpChk(82)
        If CmdDraftList.Enabled = True Then CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled = True Then CmdAccount.Enabled = Users_EmpChk(84)
        If CmdCustomer.Enabled = True Then CmdCustomer.Enabled = Users_EmpChk(85)
        ' The invoice number is editable under the same Users_CheckL(0) right that skips the edit
        ' window.
        NumInv.ReadOnly = Not Users_CheckL(0)
    End Sub
    ''' <summary>
    ''' Recalculates one DG1 row after column Col changed, updates the totals through SumNumbers and
    ''' refreshes the pole and second-screen displays. Users_Check(11) chooses which column is the
    ''' quantity for line totals: 8 when True, 9 otherwise.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG1
            ' Rows with nothing in column 2 are left untouched.
            If .Item(2, Row).Value <> "" Then
                ' When Users_Check(11) is False, columns 7 and 8 multiply into 9; e.g. 3 × 2.5 =
                ' 7.5. Editing 9 solves back for 8 = 9 / 7 when column 7 is non-zero.
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                End If
                ' Editing column 13 derives column 12 from it. When the divisor is zero, or
                ' another column changed, 13 is recomputed as quantity × column 12, which
                ' overwrites a typed 13.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    If Users_Check(11) = True Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If
                    ' Users_Check(20) takes the column 10 percentage off; e.g. 4 × 5 = 20, less
                    ' 10%, gives 18.
                    If Users_Check(20) = True Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                    End If
                End If
                ' Free items are added only under Users_Check(19), after a quantity or price
                ' column changes to a positive value, through the variant matching
                ' Users_Check(11).
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And (Col = 3 Or Col = 8) And Users_Check(11) = True Then
                    Add_Free_Item(NumRec, DG1, SCode)
                ElseIf Users_Check(19) = True And (Col = 3 Or Col = 7 Or Col = 8 Or Col = 9) And (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Users_Check(11) = False Then
                    Add_Free_Item11(NumRec, DG1, SCode)
                End If
                SumNumbers(1, False)
                SumNumbers(2, False)
                ' Each pole line is MaxChar − 10 characters of padding, then two characters (two
                ' spaces, or a space and a one-character currency), then an 8-wide amount. E.g.
                ' MaxChar 20 gives 10 + 2 + 8.
                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
                    Dim Y As String = ""
                    If Users_ACC_T_Currency = "" Then
                        Y = Y.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Y = Y.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    ' With Audit checked, MVAT non-zero and Users_Check(5) set, the shown price
                    ' includes the column 11 percentage. Under Users_Check(20) that is added after
                    ' the column 10 discount; e.g. 100 less 10% is 90, plus 15% gives 103.50.
                    If Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                        Y = Y & Format(Math.Round(Val(.Item(12, Row).Value) + Val(.Item(12, Row).Value) * Val(.Item(11, Row).Value) / 100, Users_Digits), "0.00").PadLeft(8)
                    ElseIf Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                        Y = Y & Format(Math.Round(Val(.Item(12, Row).Value) - Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value) / 100 + (Val(.Item(12, Row).Value) - Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value) / 100) * Val(.Item(11, Row).Value) / 100, Users_Digits), "0.00").PadLeft(8)
                    Else
                        If Users_Check(20) = True Then
                            Y = Y & Format(Math.Round(Val(.Item(12, Row).Value) - Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits), "0.00").PadLeft(8)
                        Else
                            Y = Y & Format(Math.Round(Val(.Item(12, Row).Value), Users_Digits), "0.00").PadLeft(8)
                        End If
                    End If
                    Pole.Write(Y)
                    ' The second line is the total caption, cut to MaxChar − 10 characters and
                    ' right-aligned, followed by SolNet.
                    Y = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)
                    If Users_ACC_T_Currency = "" Then
                        Y = Y.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Y = Y.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If
                    Y = Y & Format(Val(SolNet.Text), "0.00").PadLeft(8)
                    Pole.Write(Y)
                End If
                ' The second screen is updated only when Users_ACC_T_Pole is 1 and more than one
                ' monitor exists.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then
                    Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If
            End If
        End With
    End Sub
End Class
