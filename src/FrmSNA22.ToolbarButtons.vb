' Runs the sales form's toolbar. It covers cursor moves and search in DG1, deleting and compacting
' rows, and moving the current items to OldDG. It also handles customer lookup, list dialogs that
' reload a saved record, and the cash, credit and account buttons. Those set the payment fields,
' call Save(True), and on success start a new record through Fill_Card. SumNumbers is the shared
' recalculation. Index 1 rebuilds the item totals, VAT and net from DG1, and any other index
' rebuilds Maden, Daen and Betwen from DG2. SumNumbers does nothing while dano is False, and the
' list handlers clear dano before Fill_Card.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Drawing.Printing

Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    Private Sub SumNumbers(ByVal Index As Integer, Optional ByVal Sam As Boolean = False)
        ' On Error Resume Next
        If Not dano Then Exit Sub
        ' Clearing dano makes any nested call return at once; it is set back to True at the end.
        dano = False
        Dim TotalL As Double, Cash As Double
        If Index = 1 Then
            TotalL = 0
            ' These are reset even when DG1 has no rows, so an empty grid leaves all totals at 0.
            ' SolH is not reset.
            Total.Text = 0 : SumNum.Text = 0 : SumKg.Text = 0 : PDebit = 0
            SolNet.Text = 0 : MVAT.Text = 0 : SumLines.Text = 0
            If DG1.RowCount > 0 Then
                For I As Integer = 0 To DG1.RowCount - 1
                    ' Users_Check(11) picks quantity column 8; otherwise column 9 is used and
                    ' column 7 is also summed into TotalL. SumKg adds quantity × column 18.
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, I).Value)
                        SumKg.Text = Val(SumKg.Text) + (Val(DG1.Item(8, I).Value) * Val(DG1.Item(18, I).Value))
                    Else
                        TotalL += Val(DG1.Item(7, I).Value)
                        SumKg.Text = Val(SumKg.Text) + (Val(DG1.Item(9, I).Value) * Val(DG1.Item(18, I).Value))
                        SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(9, I).Value)
                    End If
                    ' Column 14 gets the row VAT. With Audit checked, it is added on top: 100 at
                    ' 15% gives 15. Otherwise it is extracted from an inclusive price: 115 -
                    ' 115/1.15 = 15.
                    If Audit.Checked Then
                        DG1.Item(14, I).Value = Math.Round((Val(DG1.Item(13, I).Value) * Val(DG1.Item(11, I).Value) / 100), Users_Digits)
                    Else
                        DG1.Item(14, I).Value = Math.Round(Val(DG1.Item(13, I).Value) - (Val(DG1.Item(13, I).Value) / (1 + (Val(DG1.Item(11, I).Value) / 100))), Users_Digits)
                    End If
                    MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, I).Value)
                    Total.Text = Val(Total.Text) + Val(DG1.Item(13, I).Value)
                    ' SumLines counts only rows whose column 2 is filled.
                    If DG1.Item(2, I).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    DG1.Rows.Item(I).HeaderCell.Value = (I + 1).ToString
                Next
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                ' Appending " / TotalL" makes SumNum non-numeric, so a later Val reads only the
                ' leading number.
                If TotalL <> 0 Then
                    SumNum.Text = SumNum.Text & " / " & TotalL
                End If
                ' A customer Discount percentage overrides SolH: Total 200 at 10 gives 20. With
                ' Discount 0, any SolH already entered is kept.
                If Discount <> 0 Then
                    SolH.Text = Math.Round(Val(Total.Text) * Val(Discount) / 100, Users_Digits)
                End If
                ' VAT is scaled to the discounted base: Total 200, SolH 20 and MVAT 30 give 180 ×
                ' 30 / 200 = 27.
                If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                Else
                    MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                End If
                If Not Users_Check(17) Then MVAT.Text = 0
                If TPay.Text = "وردية 4" And Users_EmpChk(87) Then MVAT.Text = 0
                ' Without Audit, prices already include VAT, so MVAT is left out of SolNet. With
                ' Audit, the example above gives 200 + 27 + 0 - 20 = 207.
                If Not Audit.Checked Then
                    SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                Else
                    SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
                End If
                ' PDebit is whatever of SolNet is not covered by SolPay.
                PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)
                Ins_To_Flex2()
            End If
        Else
            Cash = 0 : Maden = 0 : Daen = 0 : Betwen = 0
            ' An empty or zero SolM becomes 1, so the divisions below never divide by zero.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then
                For I As Integer = 0 To DG2.RowCount - 1
                    ' With Sam, only rows whose column 2 is filled count; without it, every row
                    ' does.
                    If (Sam And DG2.Item(2, I).Value <> "") Or Not Sam Then
                        ' Rows without a currency, without column 2, or in SMoney use the SolM
                        ' rate and get RMoney in column 8. Other rows use their own rate in column
                        ' 7.
                        If DG2.Item(6, I).Value = "" Or DG2.Item(2, I).Value = "" Or DG2.Item(6, I).Value = SMoney.Text Then
                            Cash = Val(SolM.Text)
                            DG2.Item(8, I).Value = RMoney.Text
                        Else
                            Cash = Val(DG2.Item(7, I).Value)
                            ' A zero rate falls back to SolM, except under Users_Check(33), where
                            ' the row then adds 0.
                            If Cash = 0 And Not Users_Check(33) Then Cash = Val(SolM.Text)
                        End If
                        ' Users_Check(33) multiplies by the row rate and then divides by SolM;
                        ' otherwise the order is reversed. For an amount of 100 with rate 4 and
                        ' SolM 2, the first gives 400 / 2 = 200 and the second 100 / 4 × 2 = 50.
                        If Users_Check(33) Then
                            Maden += Val(DG2.Item(0, I).Value) * Cash
                            Daen += Val(DG2.Item(1, I).Value) * Cash
                        Else
                            Maden += Val(DG2.Item(0, I).Value) / Cash
                            Daen += Val(DG2.Item(1, I).Value) / Cash
                        End If
                    End If
                Next
                If Users_Check(33) Then
                    Maden = Math.Round(Maden / Val(SolM.Text), Users_Digits)
                    Daen = Math.Round(Daen / Val(SolM.Text), Users_Digits)
                Else
                    Maden = Math.Round(Maden * Val(SolM.Text), Users_Digits)
                    Daen = Math.Round(Daen * Val(SolM.Text), Users_Digits)
                End If
                Betwen = Math.Round(Math.Abs(Maden - Daen), Users_Digits)
            End If
        End If
        dano = True
    End Sub

    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDown.Click
        ' The column is kept when moving between rows, and nothing happens at the last row.
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
    End Sub

    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdLeft.Click
        ' The move goes to the next visible column with a higher index, skipping hidden ones. If
        ' there is none, the cell stays where it is.
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            I = DG1.CurrentCell.ColumnIndex
            Do While I < DG1.ColumnCount - 1
                I += 1
                If DG1.Columns(I).Visible Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(I)
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRight.Click
        ' This mirrors CmdLeft and moves to the nearest visible column with a lower index.
        If DG1.CurrentCell.ColumnIndex > 0 Then
            I = DG1.CurrentCell.ColumnIndex
            Do While I > 0
                I -= 1
                If DG1.Columns(I).Visible Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(I)
                    Exit Sub
                End If
            Loop
        End If
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG1.RowCount = 0 Then Exit Sub
        DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
        ' Both sums are rebuilt because removing an item changes the item totals and the DG2
        ' balances.
        SumNumbers(1, False)
        SumNumbers(2, False)
        DG1.Focus()
    End Sub

    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG1.RowCount = 0 Then Exit Sub
        Using keyForm = New FrmKey
        ' SFind is kept between searches, so the dialog opens with the last search term.
        keyForm.Text1.Text = SFind
        If keyForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = keyForm.Text1.Text
            If SFind <> "" Then
                ' The search starts one column after the current cell and scans only visible
                ' columns. Later rows start from column 0. It runs forward to the last row and
                ' does not wrap back to the top.
                Dim ColumnC As Integer = DG1.CurrentCell.ColumnIndex + 1
                For Row As Integer = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For Column As Integer = ColumnC To DG1.ColumnCount - 1
                        If Not DG1.Columns(Column).Visible Then Continue For
                        ' InStr returns the 1-based position, and any non-zero value counts as a
                        ' match.
                        Ok = InStr(DG1.Rows(Row).Cells(Column).FormattedValue, SFind)
                        If Ok Then
                            DG1.CurrentCell = DG1.Rows(Row).Cells(Column)
                            DG1.Focus()
                            Return
                        End If
                    Next
                    ColumnC = 0
                    ' DoEvents after each row keeps the form responsive during long scans.
                    System.Windows.Forms.Application.DoEvents()
                Next
            End If
        End If
        End Using
    End Sub

    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        ' On Error Resume Next
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For I As Integer = 0 To DG1.RowCount - 1
            If DG1.Item(3, 0).Value = "" Or DG1.Item(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        ' Fifty blank rows are added back for new entries.
        DG1.RowCount += 50
        SumNumbers(1, False)
    End Sub

    Private Sub CmdBillPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdBillPrint.Click
        ' On Error Resume Next
        Dim myPrintDoc As New Printing.PrintDocument()
        ' tColor and tMensure are the fields PrintPageHandler1 shows in its received and remaining
        ' boxes.
        tColor = 0
        tMensure = 0
        myPrintDoc.PrinterSettings.PrinterName = Users_Text01
        ' The handler is attached only for this print and removed afterwards, so repeated clicks
        ' do not stack handlers.
        AddHandler myPrintDoc.PrintPage, AddressOf PrintPageHandler2
        myPrintDoc.Print()
        RemoveHandler myPrintDoc.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub

    Private Sub CmdDraftList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim frm = New FrmSMA1
        frm.CodeInv = 8
        frm.tFoFo = 0
        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Clearing dano makes SumNumbers return immediately while Fill_Card loads the chosen
            ' record, T_NumRec.
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card(True)
        End If
        frm.Dispose()
    End Sub

    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim frm = New FrmSMA2
        frm.CodeInv = 8
        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' Same loading sequence as CmdDraftList_Click, but using the FrmSMA2 list.
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card(True)
        End If
        frm.Dispose()
    End Sub

    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddNote.Click
        ' On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        Dim keyForm = New FrmKey
        DG1.Focus()
        ' The note goes into column 15 of the current row and is limited to 50 characters.
        keyForm.Text1.MaxLength = 50
        keyForm.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If keyForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then DG1.Item(15, DG1.CurrentRow.Index).Value = keyForm.Text1.Text
        BBarCode.Focus()
    End Sub

    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        Dim customerForm = New FrmALA2
        tCode = ""
        tName = ""
        I = customerForm.ShowDialog(Me)
        ' Both OK and Yes from the customer list are accepted.
        If I = Windows.Forms.DialogResult.OK Or I = Windows.Forms.DialogResult.Yes Then
            Dim DsT As New DataSet
            CCode = customerForm.DG.Item(1, customerForm.DG.CurrentRow.Index).Value
            ' The code comes from column 1 of the selected row. Single quotes are doubled to keep
            ' the SQL literal intact, and only rows with Mos = 1 are read. When nothing matches,
            ' the current customer fields are left unchanged.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [Mos] = 1", "ACC_A", DsT)
            If DsT.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = DsT.Tables("ACC_A").Rows(0)("Number").ToString
                Customer.Text = DsT.Tables("ACC_A").Rows(0)("Name").ToString
                Discount = DsT.Tables("ACC_A").Rows(0)("Discount").ToString
                TSale.Text = DsT.Tables("ACC_A").Rows(0)("TSale").ToString
                ' SalesMan is replaced only when the account has a non-empty KindR.
                If DsT.Tables("ACC_A").Rows(0)("KindR").ToString <> "" Then SalesMan.Text = DsT.Tables("ACC_A").Rows(0)("KindR").ToString
            End If
            DsT.Clear()
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        ' Send = False separates a draft save from the payment buttons, which set Send = True.
        Send = False
        S_Save(True)
    End Sub

    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        If MsgBox(LMessage(37), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = vbYes Then
            ' Under Users_EmpChk(97), hours 0 to 5 belong to the previous business day, so 02:30
            ' on day D uses D-1. SDate and the shift data are reloaded only if the date changes.
            If Users_EmpChk(97) Then
                Dim Dat As DateTime = Now.Date
                If Now.Hour <= 5 Then Dat = DateAdd("D", -1, Now.Date)
                If SDate.Value <> Dat Then SDate.Value = Dat : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            ' The whole net amount is booked as cash, with nothing left on account.
            SolD = SolNet.Text
            SolPay = SolNet.Text
            PCash = SolD
            PCredit = 0
            PDebit = 0
            Payment = SolD
            PayE = "Cash"
            Send = True
            Save(True)
            ' After a successful save, NumRec = 0 makes Fill_Card open a fresh record.
            If Ok Then
                New_Edit(18) = True
                NumRec = 0
                Fill_Card(True)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCredit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCredit.Click
        If MsgBox(LMessage(37), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = vbYes Then
            If Users_EmpChk(97) Then
                Dim Dat As DateTime = Now.Date
                If Now.Hour <= 5 Then Dat = DateAdd("D", -1, Now.Date)
                If SDate.Value <> Dat Then SDate.Value = Dat : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            SolD = SolNet.Text
            SolPay = SolNet.Text
            ' The whole net amount is booked as credit, and Payment stays 0.
            PCredit = SolD
            PCash = 0
            PDebit = 0
            Payment = 0
            PayE = "Credit"
            Send = True
            Save(True)
            If Ok Then
                New_Edit(18) = True
                NumRec = 0
                Fill_Card(True)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        If MsgBox(LMessage(37), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = vbYes Then
            If Users_EmpChk(97) Then
                Dim Dat As DateTime = Now.Date
                If Now.Hour <= 5 Then Dat = DateAdd("D", -1, Now.Date)
                If SDate.Value <> Dat Then SDate.Value = Dat : Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
            End If
            ' Only PayE is set here, so SolD, SolPay, PCash, PCredit and PDebit keep their current
            ' values. PDebit is the last SumNumbers result, SolNet - SolPay.
            PayE = "Debit"
            Send = True
            Save(True)
            If Ok Then
                New_Edit(18) = True
                NumRec = 0
                Fill_Card(True)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        ' On Error Resume Next
        Dim xDg As Windows.Forms.DataGridView = OldDG
        For I As Integer = 0 To DG1.RowCount - 1
            ' Rows with a filled column 2 are copied, columns 0 through 18, to the end of OldDG.
            ' The yellow button shows that OldDG holds items.
            If DG1.Item(2, I).Value <> "" Then
                xDg.RowCount += 1
                CmdAddOrder.BackColor = Color.Yellow
                xDg.Item(0, xDg.RowCount - 1).Value = DG1.Item(0, I).Value
                xDg.Item(1, xDg.RowCount - 1).Value = DG1.Item(1, I).Value
                xDg.Item(2, xDg.RowCount - 1).Value = DG1.Item(2, I).Value
                xDg.Item(3, xDg.RowCount - 1).Value = DG1.Item(3, I).Value
                xDg.Item(4, xDg.RowCount - 1).Value = DG1.Item(4, I).Value
                xDg.Item(5, xDg.RowCount - 1).Value = DG1.Item(5, I).Value
                xDg.Item(6, xDg.RowCount - 1).Value = DG1.Item(6, I).Value
                xDg.Item(7, xDg.RowCount - 1).Value = DG1.Item(7, I).Value
                xDg.Item(8, xDg.RowCount - 1).Value = DG1.Item(8, I).Value
                xDg.Item(9, xDg.RowCount - 1).Value = DG1.Item(9, I).Value
                xDg.Item(10, xDg.RowCount - 1).Value = DG1.Item(10, I).Value
                xDg.Item(11, xDg.RowCount - 1).Value = DG1.Item(11, I).Value
                xDg.Item(12, xDg.RowCount - 1).Value = DG1.Item(12, I).Value
                xDg.Item(13, xDg.RowCount - 1).Value = DG1.Item(13, I).Value
                xDg.Item(14, xDg.RowCount - 1).Value = DG1.Item(14, I).Value
                xDg.Item(15, xDg.RowCount - 1).Value = DG1.Item(15, I).Value
                xDg.Item(16, xDg.RowCount - 1).Value = DG1.Item(16, I).Value
                xDg.Item(17, xDg.RowCount - 1).Value = DG1.Item(17, I).Value
                xDg.Item(18, xDg.RowCount - 1).Value = DG1.Item(18, I).Value
            End If
        Next
        ' The loop bound is fixed at entry, so removing row 0 that many times empties the grid.
        For I As Integer = 0 To DG1.RowCount - 1
            DG1.Rows.RemoveAt(0)
        Next
        DG1.RowCount += 50
        SumNumbers(1, False)
        ' The DG2 balances are rebuilt with Sam = True.
        SumNumbers(2, True)
        xDg = Nothing
    End Sub

    Private Sub CmdCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCalc.Click
        Dim frm As New Calculator
        If frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' A calculator result is applied only when the current cell is in column 8 or later.
            ' It goes through Text1 and PSetCellValue for that cell.
            If DG1.Rows.Count > 0 AndAlso DG1.CurrentCell IsNot Nothing AndAlso DG1.CurrentCell.ColumnIndex >= 8 Then
                Text1.Text = frm.LBlDisplay.Text
                Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub

End Class
