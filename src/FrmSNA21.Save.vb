' Saves the point-of-sale invoice shown in the form and, for a sent sale, runs the payment dialog
' and prints receipts. Save calls Ins_To_Flex2 and then S_Save, which checks the account and
' total, picks the invoice number, writes through SS_Save and refreshes the commands through
' Majed. Save then opens a cash, credit or split-payment dialog according to PayE, and the
' dialog's result decides whether receipts print or the invoice is saved again with Send cleared.
' Sum_Qty recalculates one edited grid row, re-totals through SumNumbers and sends the row to the
' pole display and the second screen. The shared fields Ok, Send, PayE, SolD, SolPay, PCash,
' PCredit, PDebit, tColor and tMensure carry state between these methods.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient
Imports MySql.Data
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Convert
Imports System.IO.Ports

Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks and saves the current invoice, and Ok afterwards tells the caller whether it
    ''' succeeded. Every exit goes through Close_Net, which balances the Open_Net call at the start.
    ''' Under On Error Resume Next, a statement that fails is skipped and execution goes on with the
    ''' next one.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Call Open_Net()
        ' An empty SCode means no account is set, so the sale is refused. Ok is cleared so that
        ' Save opens no payment dialog, and focus goes back to the barcode box.
        If SCode = "" Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الحساب", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
            Call Close_Net()
            Exit Sub
        End If

        ' Val gives 0 both for a zero total and for text that is not a number, so either case
        ' refuses the save.
        If Val(Total.Text) = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون قيمة للفاتورة", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            BBarCode.Focus()
            Call Close_Net()
            Exit Sub
        End If

        ' Cash and Credit take the whole net from SolNet.Text and place it all in PCash or in
        ' PCredit. Any other PayE, such as the split path in Save, keeps the PCash and PCredit
        ' already set and builds SolD from their sum. For example, PCash 60 and PCredit 40 give
        ' SolD 100 and Payment 60, and PDebit is left as it was.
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
            SolD = Math.Round(PCash + PCredit, Users_Digits)
            SolPay = SolD
            Payment = PCash
        End If

        ' A sent sale that has no invoice number yet gets one before Is_Older runs. The TPay
        ' literal chooses which of the two numbering routines is used.
        If Trim(NumInv.Text) = "" And Send Then
            If TPay.Text = "وردية 4" Then
                Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
            Else
                Call Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
            End If
        End If

        ' A blank number marks a new invoice, so Ok is set True and the renumbering below is
        ' skipped. Otherwise Is_Older runs, and the Ok value left after it decides whether new
        ' numbers are read.
        If Trim(NumInv.Text) = "" Then
            Ok = True
        Else
            Call Is_Older()
        End If

        ' When Ok is False the invoice is numbered again. An unsent sale reads the next number
        ' with an empty third argument, and a sent sale uses the send numbering. Outside the fixed
        ' TPay literal, the PayTime entry for SDate and TPay is also read.
        If Not Ok And Not Send Then
            If TPay.Text = "وردية 4" Then
                Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
            Else
                Call Read_NumB_Stock_F("8", NumB, "")
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
        ElseIf Not Ok And Send Then
            If TPay.Text = "وردية 4" Then
                Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
            Else
                Call Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
        End If

        ' Ok is forced True on every path past validation. In Save, a False Ok after S_Save
        ' therefore means the account or total check refused the sale, or SS_Save failed.
        Ok = True

        Call SS_Save()

        ' Majed runs after the write, so the enabled commands reflect the saved values of Send,
        ' SolPay and NumRec.
        Call Majed()

        ' Is_Save(18) is raised only when the save succeeds. A failed SS_Save leaves its earlier
        ' value unchanged.
        If Ok Then Is_Save(18) = True
        BBarCode.Focus()

        ' The colon places Ref(2) inside the single-line If, so both refreshes run only when IsRef
        ' and Ok are both True.
        If IsRef And Ok Then Call Ref(1) : Call Ref(2)

        Call Close_Net()

        BBarCode.Focus()

    End Sub
    ''' <summary>
    ''' This is the entry point for saving. It calls Ins_To_Flex2 and then S_Save. Only for a sent
    ''' invoice that saved does it open the dialog that matches PayE. In each dialog, result 1
    ''' prints receipts and result 2 clears Send and Ok and calls SS_Save again. Close_Pole before
    ''' the dialog and Open_Pole after it bracket the dialog on every path.
    ''' </summary>
    Private Sub Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Call Ins_To_Flex2()

        Call S_Save(IsRef)

        ' tColor holds the net while the dialog is open. After result 1 it is replaced by the
        ' amount paid, and tMensure is set to the change, before printing.
        If Ok And Send And PayE = "Cash" Then
            Dim FrmSEA21 As New FrmSEA2
            ' A Dim with several names and As New creates a separate PrintDocument for each name.
            ' PrintDoc1 is replaced again below before it is used.
            Dim PrintDoc1, PrintDoc2 As New PrintDocument
            Dim CopyPrint1, CopyPrint2 As Double
            tColor = SolNet.Text

            Call Close_Pole()

            i = FrmSEA21.ShowDialog(Me)

            If i = 1 Then
                ' Printing is skipped when no printer is installed. When Users_Check(35) is set,
                ' PrintDoc1 copies print before the PrintDoc2 copies. Both go to Users_Text01, and
                ' each loop runs Val(CPrint.Text) times, so 2 prints two of each and 0 prints
                ' none.
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    PrintDoc1 = New PrintDocument

                    tColor = FrmSEA21.SolD.Text
                    tMensure = FrmSEA21.Balance.Text

                    If Users_Check(35) Then

                        PrintDoc1.PrinterSettings.PrinterName = Users_Text01

                        For CopyPrint1 = 1 To Val(FrmSEA21.CPrint.Text)

                            ' The handler is added and removed around each Print call, so it is
                            ' attached exactly once per copy and is not left attached after the
                            ' loop.
                            AddHandler PrintDoc1.PrintPage, AddressOf PrintPageHandler1
                            PrintDoc1.Print()
                            RemoveHandler PrintDoc1.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    PrintDoc2.PrinterSettings.PrinterName = Users_Text01

                    For CopyPrint2 = 1 To Val(FrmSEA21.CPrint.Text)

                        AddHandler PrintDoc2.PrintPage, AddressOf PrintPageHandler2
                        PrintDoc2.Print()
                        RemoveHandler PrintDoc2.PrintPage, AddressOf PrintPageHandler2
                    Next
                End If

                ' A non-zero Balance shows the amount due, the amount received and the amount
                ' returned together in one message box.
                If Val(FrmSEA21.Balance.Text) <> 0 Then
                    MsgBox("المبلغ المطلوب : " & Val(FrmSEA21.SolNet.Text) & Chr(13) & "المبلغ المقبوض : " & Val(FrmSEA21.SolD.Text) & Chr(13) & "المبلغ المرتجع : " & Val(FrmSEA21.Balance.Text), MsgBoxStyle.Exclamation, STitle)
                End If

            ElseIf i = 2 Then

                ' Result 2 saves again through SS_Save with Send and Ok both False, and nothing is
                ' printed.
                Send = False
                Ok = False

                Call SS_Save()

            End If

            Call Open_Pole()
            FrmSEA21.Dispose()

        ElseIf Ok And Send And PayE = "Credit" Then
            Dim FrmSEA51 As New FrmSEA5
            Dim PrintDoc1, PrintDoc2 As New PrintDocument
            Dim CopyPrint1, CopyPrint2 As Double

            tColor = SolNet.Text

            Call Close_Pole()

            ' The credit path sets tMensure to 0 and keeps tColor at the net, so printing carries
            ' no change amount.
            tMensure = 0

            i = FrmSEA51.ShowDialog(Me)

            If i = 1 Then
                If PrinterSettings.InstalledPrinters.Count > 0 Then
                    PrintDoc1 = New PrintDocument

                    If Users_Check(35) Then

                        PrintDoc1.PrinterSettings.PrinterName = Users_Text01

                        For CopyPrint1 = 1 To Val(FrmSEA51.CPrint.Text)

                            AddHandler PrintDoc1.PrintPage, AddressOf PrintPageHandler1
                            PrintDoc1.Print()
                            RemoveHandler PrintDoc1.PrintPage, AddressOf PrintPageHandler1
                        Next
                    End If

                    PrintDoc2.PrinterSettings.PrinterName = Users_Text01

                    For CopyPrint2 = 1 To Val(FrmSEA51.CPrint.Text)

                        AddHandler PrintDoc2.PrintPage, AddressOf PrintPageHandler2
                        PrintDoc2.Print()
                        RemoveHandler PrintDoc2.PrintPage, AddressOf PrintPageHandler2
                    Next
                End If
            ElseIf i = 2 Then

                Send = False
                Ok = False

                Call SS_Save()

            End If

            Call Open_Pole()
            FrmSEA51.Dispose()

        ElseIf Ok And Send And PayE = "Debit" Then

            ' The split dialog is filled with the account, the net, the current cash and credit
            ' split, the name and the customer. Its Cash, Credit and Debit fields then decide how
            ' the sale is saved again.
            Dim FrmSEA61 As New FrmSEA6

            tColor = SolNet.Text

            Call Close_Pole()

            FrmSEA61.SCode = SCode
            FrmSEA61.SolNet.Text = tColor
            FrmSEA61.Cash.Text = PCash
            FrmSEA61.Credit.Text = PCredit
            FrmSEA61.SName.Text = SName.Text
            FrmSEA61.Customer = Customer.Text
            tMensure = 0

            i = FrmSEA61.ShowDialog(Me)

            ' Yes saves like OK but skips printing, which is tied to result 1 only.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then

                ' If only cash or only credit is non-zero, the sale is saved again as a plain Cash
                ' or Credit sale with PayE switched. S_Save then takes the full net from
                ' SolNet.Text.
                If Val(FrmSEA61.Cash.Text) <> 0 And Val(FrmSEA61.Credit.Text) = 0 And Val(FrmSEA61.Debit.Text) = 0 Then
                    tColor = Val(FrmSEA61.Cash.Text)
                    tMensure = Val(FrmSEA61.VChange.Text)

                    SolD = SolNet.Text
                    SolPay = SolNet.Text
                    PCash = SolD
                    PCredit = 0
                    PDebit = 0
                    PayE = "Cash"
                    Payment = SolD

                    Call Ins_To_Flex2()
                    Call S_Save(False)
                ElseIf Val(FrmSEA61.Cash.Text) = 0 And Val(FrmSEA61.Credit.Text) <> 0 And Val(FrmSEA61.Debit.Text) = 0 Then
                    tColor = Val(FrmSEA61.Credit.Text)
                    tMensure = Val(FrmSEA61.VChange.Text)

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

                    ' A mixed split takes the dialog's account and customer and keeps PayE as
                    ' "Debit", so S_Save's else branch works from PCash and PCredit.
                    SCode = FrmSEA61.SCode
                    NumCode = FrmSEA61.NumCode
                    SName.Text = FrmSEA61.SName.Text
                    Customer.Text = FrmSEA61.Customer

                    PCash = Val(FrmSEA61.Cash.Text)
                    PCredit = Val(FrmSEA61.Credit.Text)
                    PDebit = Val(FrmSEA61.Debit.Text)
                    Payment = Val(FrmSEA61.Cash.Text)
                    tMensure = Val(FrmSEA61.VChange.Text)

                    tColor = Math.Round(PCash + PCredit, Users_Digits)

                    ' With 60 cash, 50 credit and 10 change, tColor becomes 110 and SolD and
                    ' SolPay become 100. S_Save still recomputes SolD and SolPay from PCash +
                    ' PCredit, because PayE is still "Debit" here, so PCash is first reduced by
                    ' the change.
                    SolD = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    SolPay = Math.Round(PCash + PCredit - Val(tMensure), Users_Digits)
                    PCash = Math.Round(PCash - Val(tMensure), Users_Digits)

                    Call Ins_To_Flex2()
                    Call S_Save(False)

                    ' After S_Save, the dialog amounts are put back into PCash, PCredit and PDebit
                    ' without the change deducted.
                    PCash = Val(FrmSEA61.Cash.Text)
                    PCredit = Val(FrmSEA61.Credit.Text)
                    PDebit = Val(FrmSEA61.Debit.Text)

                End If
                If i = 1 Then
                    If PrinterSettings.InstalledPrinters.Count > 0 Then
                        Dim PrintDoc1, PrintDoc2 As New PrintDocument
                        Dim CopyPrint1, CopyPrint2 As Double

                        If Users_Check(35) Then

                            PrintDoc1.PrinterSettings.PrinterName = Users_Text01

                            For CopyPrint1 = 1 To Val(FrmSEA61.CPrint.Text)

                                AddHandler PrintDoc1.PrintPage, AddressOf PrintPageHandler1
                                PrintDoc1.Print()
                                RemoveHandler PrintDoc1.PrintPage, AddressOf PrintPageHandler1
                            Next

                        End If

                        PrintDoc2.PrinterSettings.PrinterName = Users_Text01

                        For CopyPrint2 = 1 To Val(FrmSEA61.CPrint.Text)

                            AddHandler PrintDoc2.PrintPage, AddressOf PrintPageHandler2
                            PrintDoc2.Print()
                            RemoveHandler PrintDoc2.PrintPage, AddressOf PrintPageHandler2
                        Next

                    End If

                End If

            ElseIf i = 2 Then

                ' Unlike the cash and credit paths, result 2 here calls Ins_To_Flex2 before saving
                ' again with Send and Ok cleared.
                Call Ins_To_Flex2()

                Send = False
                Ok = False

                Call SS_Save()
            End If

            Call Open_Pole()
            FrmSEA61.Dispose()

        End If

        BBarCode.Focus()

    End Sub
    ''' <summary>
    ''' Sets which commands and fields are enabled from the user's permission flags. New_Edit(18) is
    ''' narrowed first. It is cleared when CPay is -1 and permission 110 is missing, or when the
    ''' user lacks permission 0 and the invoice date is older than Users_Text03 days.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next

        If CPay = -1 And Not Users_CheckL(110) Then
            New_Edit(18) = False
        End If

        If Not Users_CheckL(0) And New_Edit(18) Then

            If Val(Users_Text03) > 0 Then
                Dim D As Date

                D = SDate.Value

                ' The window counts the invoice day itself. With Users_Text03 = 3 and SDate on the
                ' 10th, D is the 12th, so editing stays allowed through the 12th and is cleared
                ' from the 13th.
                D = DateAdd("D", Val(Users_Text03) - 1, D)

                If Now.Date > D Then
                    New_Edit(18) = False
                End If

            End If
        End If

        Audit.Enabled = Users_CheckL(106)

        ' A sent invoice allows the payment and draft commands only while New_Edit(18) holds.
        ' Users_EmpChk(88) then locks the payment buttons once SolPay is non-zero. An unsent
        ' invoice follows permission 103.
        If Send Then
            CmdCash.Enabled = New_Edit(18)
            CmdCredit.Enabled = New_Edit(18)
            CmdAccount.Enabled = New_Edit(18)
            CmdDraftSave.Enabled = New_Edit(18)
            If Users_EmpChk(88) Then
                If SolPay <> 0 Then
                    CmdCash.Enabled = False
                    CmdCredit.Enabled = False
                    CmdAccount.Enabled = False
                End If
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

        ' A draft save is never offered for a sent invoice, whatever the branches above set.
        If CmdDraftSave.Enabled Then
            CmdDraftSave.Enabled = Not Send
        End If

        ' With NumRec at 0, printing is disabled.
        If NumRec = 0 Then
            CmdPrint.Enabled = False
        End If

        SolH.ReadOnly = Not Users_EmpChk(90)
        MVAT.ReadOnly = Not Users_EmpChk(90)
        SolOther.ReadOnly = Not Users_EmpChk(90)

        ' These lines can only disable a command. A command that is already off stays off, and an
        ' enabled one stays on only if its employee flag allows it.
        If CmdAddOrder.Enabled Then CmdAddOrder.Enabled = Users_EmpChk(81)
        If CmdInvList.Enabled Then CmdInvList.Enabled = Users_EmpChk(82)
        If CmdDraftList.Enabled Then CmdDraftList.Enabled = Users_EmpChk(83)
        If CmdAccount.Enabled Then CmdAccount.Enabled = Users_EmpChk(84)
        If CmdCustomer.Enabled Then CmdCustomer.Enabled = Users_EmpChk(85)

        ' Only users with permission 0 can type an invoice number.
        NumInv.ReadOnly = Not Users_CheckL(0)

    End Sub
    ''' <summary>
    ''' Recalculates row Row after an edit in column Col, then re-totals and updates the displays.
    ''' Rows with an empty column 2 are ignored. Users_Check(11) decides which column holds the
    ''' quantity: column 8 when set, and otherwise column 9, which is linked to columns 7 and 8.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)

        On Error Resume Next

        With DG1
            If .Item(2, Row).Value <> "" Then

                Dim Str As String

                ' When flag 11 is off, columns 7, 8 and 9 are linked by 9 = 7 × 8. Editing 7 or 8
                ' recomputes 9. Editing 9 solves back for 8 = 9 / 7, so 9 = 12 with 7 = 4 gives 8
                ' = 3. This back-solve is skipped when column 7 is zero.
                If (Col = 7 Or Col = 8) And Not Users_Check(11) Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)

                ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Not Users_Check(11) Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)

                End If

                ' Editing the line total in column 13 solves back for the unit price in column 12
                ' from the quantity. Any other edit recomputes column 13 as quantity × price, so
                ' quantity 3 at 2.50 gives 7.50. Flag 20 then removes column 10 as a percentage,
                ' so a 10 in column 10 leaves 6.75.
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

                    If Users_Check(20) Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - (Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value)) / 100, Users_Digits)
                    End If

                End If

                ' Flag 19 adds free items through one of two routines chosen by flag 11. This
                ' happens only when a quantity is positive and the edit was in the item code
                ' column or a quantity column.
                If Users_Check(19) And Val(.Item(8, Row).Value) > 0 And (Col = 2 Or Col = 8) And Users_Check(11) Then

                    Call Add_Free_Item(NumRec, DG1, SCode)

                ElseIf Users_Check(19) And (Col = 2 Or Col = 7 Or Col = 8 Or Col = 9) And (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Not Users_Check(11) Then

                    Call Add_Free_Item11(NumRec, DG1, SCode)
                End If

                ' SumNumbers(1) re-totals the items and SumNumbers(2) re-totals the second grid,
                ' and both must run after the row edit.
                Call SumNumbers(1, False)
                Call SumNumbers(2, False)

                ' The pole display gets two lines, each made of a label padded to
                ' Users_ACC_T_MaxChar - 10, the currency, and an amount 8 characters wide. The
                ' first line shows the row price, adding VAT from column 11 and discount from
                ' column 10 as Audit, MVAT and flags 5 and 20 require. For example, price 100 with
                ' discount 10 and VAT 15 gives 103.50.
                If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then

                    Str = ""

                    If Users_ACC_T_Currency = "" Then
                        Str = Str.PadRight(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Str = Str.PadRight(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If

                    If Audit.Checked And Val(MVAT.Text) <> 0 And Not Users_Check(20) And Users_Check(5) Then
                        Str = Str & Format(Math.Round(Val(.Item(12, Row).Value) + ((Val(.Item(12, Row).Value) * Val(.Item(11, Row).Value)) / 100), Users_Digits), "0.00").PadLeft(8)

                    ElseIf Audit.Checked And Val(MVAT.Text) <> 0 And Users_Check(20) And Users_Check(5) Then

                        Str = Str & Format(Math.Round(Val(.Item(12, Row).Value) - ((Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value)) / 100) + (((Val(.Item(12, Row).Value) - ((Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value)) / 100)) * Val(.Item(11, Row).Value)) / 100), Users_Digits), "0.00").PadLeft(8)

                    ElseIf Users_Check(20) Then
                        Str = Str & Format(Math.Round(Val(.Item(12, Row).Value) - ((Val(.Item(12, Row).Value) * Val(.Item(10, Row).Value)) / 100), Users_Digits), "0.00").PadLeft(8)

                    Else
                        Str = Str & Format(Math.Round(Val(.Item(12, Row).Value), Users_Digits), "0.00").PadLeft(8)
                    End If

                    Pole.Write(Str)

                    ' The second line shows Users_ACC_T_TotalText cut to MaxChar - 10 and
                    ' right-aligned, followed by the invoice net.
                    Str = Mid(Users_ACC_T_TotalText, 1, Users_ACC_T_MaxChar - 10)

                    If Users_ACC_T_Currency = "" Then
                        Str = Str.PadLeft(Users_ACC_T_MaxChar - 10, " ") & "  "
                    Else
                        Str = Str.PadLeft(Users_ACC_T_MaxChar - 10, " ") & " " & Users_ACC_T_Currency
                    End If

                    Str = Str & Format(Val(SolNet.Text), "0.00").PadLeft(8)

                    Pole.Write(Str)

                End If

                ' When more than one screen is attached, the row's code and price and the net are
                ' also sent to Second_Screen.
                If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then

                    Second_Screen.Set_Item(.Item(2, Row).Value, Users_ACC_T_Currency & " " & Format(Val(.Item(12, Row).Value), "0.00"), DG1, SolNet.Text)
                End If

            End If

        End With

    End Sub

End Class
