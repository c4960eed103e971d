' Runs the toolbar of a sales-entry form whose item lines live in grid DG1: moving and searching
' the current cell, deleting and compacting lines, adding notes, choosing a customer, moving lines
' into OldDG, and finishing the sale as cash, credit card or account. Most actions end by calling
' SumNumbers, which rebuilds the DG1 totals with index 1 and the DG2 totals with index 2, and
' which does nothing while the shared dano flag is False. The three payment buttons set PayE and
' the payment amounts before Save(True), and they load a fresh record with Fill_Card(True) only
' when Ok comes back True.
Imports System.Data
Imports System.Data.SqlTypes
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 1 recomputes the line totals, VAT and net amount from DG1. Any other index recomputes
    ''' Maden, Daen and their absolute difference Betwen from DG2. When Sam is True, DG2 rows with
    ''' an empty column 2 are ignored.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        ' Because of Resume Next, a bad cell value skips only its own statement, so the method
        ' still reaches the final line that sets dano back to True.
        On Error Resume Next
        ' dano is cleared for the length of the run, so any call made while it is False, including
        ' one caused by the cell writes below, returns at once.
        If dano = False Then Exit Sub
        dano = False

        If Index = 1 Then
            Dim I As Integer, A As Double = 0
            Total.Text = 0
            SumNum.Text = 0
            SumKg.Text = 0
            PDebit = 0
            SolNet.Text = 0 : MVAT.Text = 0 : SumLines.Text = 0
            If DG1.RowCount > 0 Then
                For I = 0 To DG1.RowCount - 1
                    ' Users_Check(11) picks the quantity column: column 8 alone, or column 9 with
                    ' column 7 summed separately into A. SumKg adds quantity times column 18 for
                    ' each row.
                    If Users_Check(11) = True Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, I).Value)
                        SumKg.Text = Val(SumKg.Text) + (Val(DG1.Item(8, I).Value) * Val(DG1.Item(18, I).Value))
                    Else
                        A = A + Val(DG1.Item(7, I).Value)
                        SumKg.Text = Val(SumKg.Text) + (Val(DG1.Item(9, I).Value) * Val(DG1.Item(18, I).Value))
                        SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(9, I).Value)
                    End If
                    ' Audit checked adds VAT on top: a line of 100 at rate 13 gives 13. Unchecked
                    ' treats column 13 as VAT-inclusive: 113 at rate 13 gives 113 - 113/1.13 = 13.
                    If Audit.Checked = True Then
                        DG1.Item(14, I).Value = Math.Round(Val(DG1.Item(13, I).Value) * Val(DG1.Item(11, I).Value) / 100, Users_Digits)
                    Else
                        DG1.Item(14, I).Value = Math.Round(Val(DG1.Item(13, I).Value) - (Val(DG1.Item(13, I).Value) / (1 + (Val(DG1.Item(11, I).Value) / 100))), Users_Digits)
                    End If
                    MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, I).Value)
                    Total.Text = Val(Total.Text) + Val(DG1.Item(13, I).Value)
                    ' SumLines counts only rows with text in column 2, but every row, blank or
                    ' not, gets its 1-based number in the row header.
                    If DG1.Item(2, I).Value <> "" Then
                        SumLines.Text = Val(SumLines.Text) + 1
                    End If
                    DG1.Rows.Item(I).HeaderCell.Value = (I + 1).ToString
                Next
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                ' When A is not 0, the quantity box reads as "quantity / column-7 total", for
                ' example "12 / 3".
                If A <> 0 Then
                    SumNum.Text = SumNum.Text & " / " & A
                End If
                ' A customer Discount is turned into an amount: a Total of 200 with a Discount of
                ' 10 gives SolH 20. When Discount is 0, SolH keeps whatever it already holds.
                If Discount <> 0 Then SolH.Text = Math.Round(Val(Total.Text) * Val(Discount) / 100, Users_Digits)

                ' VAT is scaled down in proportion to the discount: a VAT of 26 on a Total of 200
                ' with SolH 20 becomes 26 * 180 / 200 = 23.4. The Total check avoids dividing by
                ' zero.
                If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                Else
                    MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                End If

                If Users_Check(17) = False Then MVAT.Text = 0
                If TPay.Text = "Shift 4" And Users_EmpChk(87) = True Then MVAT.Text = 0


                ' Without Audit the VAT is already inside Total, so only the discount and SolOther
                ' change the net. With Audit the VAT is added on top.
                If Audit.Checked = False Then
                    SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                Else
                    SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
                End If
                ' PDebit is what remains unpaid after SolPay, so it can be negative when more than
                ' the net has been paid.
                PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)
                Ins_To_Flex2()
            End If
        Else
            Dim I As Integer, A As Double = 0
            Maden = 0 : Daen = 0 : Betwen = 0
            ' SolM is used as a divisor and multiplier below, so 0 or an empty value is replaced
            ' by 1.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then

                For I = 0 To DG2.RowCount - 1
                    If (Sam = True And DG2.Item(2, I).Value <> "") Or (Sam <> True) Then
                        ' Rows with no currency in column 6, no text in column 2, or the currency
                        ' in SMoney.Text use the rate SolM and get RMoney.Text written into column
                        ' 8. Other rows use their own rate from column 7.
                        If DG2.Item(6, I).Value = "" Or DG2.Item(2, I).Value = "" Or DG2.Item(6, I).Value = SMoney.Text Then
                            A = Val(SolM.Text)
                            DG2.Item(8, I).Value = RMoney.Text
                        Else
                            A = Val(DG2.Item(7, I).Value)
                        End If
                        ' The two modes invert each other. With SolM 4 and a row rate of 2, a
                        ' column-0 value of 100 gives 100*2/4 = 50 when Users_Check(33) is True
                        ' and 100/2*4 = 200 otherwise. A row rate of 0 falls back to SolM only in
                        ' the dividing mode.
                        If Users_Check(33) = True Then
                            Maden += (Val(DG2.Item(0, I).Value) * A)
                            Daen += (Val(DG2.Item(1, I).Value) * A)
                        Else
                            If A = 0 Then A = Val(SolM.Text)
                            Maden += (Val(DG2.Item(0, I).Value) / A)
                            Daen += (Val(DG2.Item(1, I).Value) / A)
                        End If
                    End If
                Next
                If Users_Check(33) = True Then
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
    Private Sub CmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdDown.Click
        ' On the last row nothing happens; otherwise the selection moves down one row and keeps
        ' the same column.
        If DG1.CurrentRow.Index < DG1.Rows.Count - 1 Then
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
        Else
            Exit Sub
        End If
    End Sub
    Private Sub CmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdUp.Click
        If DG1.CurrentRow.Index > 0 Then
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index - 1).Cells(DG1.CurrentCell.ColumnIndex)
        Else
            Exit Sub
        End If
    End Sub
    Private Sub CmdLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdLeft.Click
        ' Moves to the nearest visible column with a higher index, skipping hidden ones. When
        ' there is none, the selection stays where it is.
        If DG1.CurrentCell.ColumnIndex < DG1.ColumnCount - 1 Then
            i = DG1.CurrentCell.ColumnIndex
            Do While i < (DG1.ColumnCount - 1)
                i += 1
                If DG1.Columns.Item(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Do
                End If
            Loop
        End If
    End Sub
    Private Sub CmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdRight.Click
        ' Mirror of the handler above: moves to the nearest visible column with a lower index.
        If DG1.CurrentCell.ColumnIndex > 0 Then
            i = DG1.CurrentCell.ColumnIndex
            Do While i > 0
                i = i - 1
                If DG1.Columns.Item(i).Visible = True Then
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                    Exit Do
                End If
            Loop
        End If
    End Sub
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdDel.Click
        If DG1.RowCount = 0 Then Exit Sub
        ' After the row is removed, both totals are rebuilt so the summary boxes match the
        ' remaining lines.
        DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
        SumNumbers(1, False)
        SumNumbers(2, False)
        DG1.Focus()
    End Sub
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdFind.Click
        If DG1.RowCount = 0 Then
            Exit Sub
        Else
            Using key As New FrmKey
            Dim Z, y As Integer
            ' The dialog starts with the previous search text, which SFind keeps between clicks.
            key.Text1.Text = SFind
            If key.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                SFind = key.Text1.Text
                If SFind <> "" Then
                    ' The search starts one column to the right of the current cell, runs across
                    ' the rest of the current row, then restarts at column 0 on each following
                    ' row. It never wraps back to the rows above.
                    Z = DG1.CurrentCell.ColumnIndex + 1
                    For y = DG1.CurrentRow.Index To DG1.RowCount - 1
                        For Z = Z To DG1.ColumnCount - 1
                            If DG1.Columns.Item(Z).Visible = True Then
                                ' InStr returns the 1-based position of the match, or 0 when there
                                ' is none, so any match counts as found. Hidden columns are
                                ' skipped and the displayed FormattedValue is what gets searched.
                                Ok = InStr(DG1.Rows(y).Cells(Z).FormattedValue, SFind)
                                If Ok = True Then
                                    DG1.CurrentCell = DG1.Rows(y).Cells(Z)
                                    DG1.Focus()
                                    Exit Sub
                                End If
                            End If
                        Next
                        Z = 0
                        ' DoEvents keeps the form responsive while a long grid is scanned.
                        Application.DoEvents()
                    Next
                End If
            End If
            End Using
        End If
    End Sub
    Private Sub CmdRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdRef.Click
        On Error Resume Next
        Dim I As Integer
        ' After an ascending sort by column 3, rows with an empty or missing column 3 are removed
        ' from the top until the first filled row is reached. Then 50 blank rows are appended for
        ' new entries.
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For I = 0 To DG1.RowCount - 1
            If DG1.Item(3, 0).Value = "" Or DG1.Item(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next
        DG1.RowCount += 50
        SumNumbers(1, False)
    End Sub
    Private Sub CmdBillPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdBillPrint.Click
        On Error Resume Next
        Dim Biil As New PrintDocument
        ' tColor and tMensure are reset to 0 before printing, and the document goes to the printer
        ' named in Users_Text01.
        tColor = 0 : tMensure = 0
        Biil.PrinterSettings.PrinterName = Users_Text01
        AddHandler Biil.PrintPage, AddressOf PrintPageHandler2
        Biil.Print()
        ' The handler is attached only for this one Print call.
        RemoveHandler Biil.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub
    Private Sub CmdDraftList_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles CmdDraftList.Click
        Dim DL As New FrmSME1
        DL.CodeInv = 8
        DL.tFoFo = 0
        If DL.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' After a draft is chosen, dano is cleared so that SumNumbers is skipped while
            ' Fill_Card(True) loads record T_NumRec.
            New_Edit(18) = Users_CheckL(102)
            dano = False : NumRec = T_NumRec : Fill_Card(True)
        End If
        DL.Dispose()
    End Sub
    Private Sub CmdInvList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdInvList.Click
        Dim IL As New FrmSME2
        IL.CodeInv = 8
        If IL.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False : NumRec = T_NumRec : Fill_Card(True)
        End If
        IL.Dispose()
    End Sub
    Private Sub CmdAddNote_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdAddNote.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        Dim key As New FrmKey
        DG1.Focus()
        ' Column 15 holds the line note, limited to 50 characters. It is changed only when the
        ' dialog returns OK.
        key.Text1.MaxLength = 50 : key.Text1.Text = DG1.Item(15, DG1.CurrentRow.Index).Value
        If key.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then DG1.Item(15, DG1.CurrentRow.Index).Value = key.Text1.Text
        BBarCode.Focus()
    End Sub
    Private Sub CmdCustomer_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdCustomer.Click
        Dim AL As New FrmALE2
        tCode = "" : tName = ""
        i = AL.ShowDialog(Me)
        ' Both OK and Yes from the account list are taken as a selection, and the code is read
        ' from column 1 of that list's current row.
        If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
            Dim dt As Data.DataSet = New Data.DataSet
            CCode = AL.DG.Item(1, AL.DG.CurrentRow.Index).Value
            ' Doubling any apostrophe keeps the code inside the quoted SQL literal. Only accounts
            ' with Mos = 1 are matched.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" + Replace(CCode, "'", "''") + "' And [Mos] = 1", "ACC_A", dt)
            If dt.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = dt.Tables("ACC_A").Rows(0).Item("Number").ToString()
                Customer.Text = dt.Tables("ACC_A").Rows(0).Item("Name").ToString()
                Discount = dt.Tables("ACC_A").Rows(0).Item("Discount").ToString()
                TSale.Text = dt.Tables("ACC_A").Rows(0).Item("TSale").ToString()
                ' An empty KindR leaves the salesman already shown unchanged.
                If dt.Tables("ACC_A").Rows(0).Item("KindR").ToString() <> "" Then
                    SalesMan.Text = dt.Tables("ACC_A").Rows(0).Item("KindR").ToString()
                End If
            End If
            dt.Clear()
        End If
        BBarCode.Focus()
    End Sub
    Private Sub CmdDraftSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdDraftSave.Click
        ' Send is False for a draft and True for the three payment buttons below.
        Send = False
        S_Save(True)
    End Sub
    Private Sub CmdCash_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdCash.Click
        If MsgBox(LMessage(37), Microsoft.VisualBasic.MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.Question, STitle) = Microsoft.VisualBasic.MsgBoxResult.Yes Then
            If Users_EmpChk(97) = True Then
                Dim aDate As Date = Now.Date
                ' With Users_EmpChk(97), sales made up to 05:59 belong to the previous day: at
                ' 02:30 the date becomes yesterday's. SDate and the pay-time data are reloaded
                ' only when the date actually changes.
                If Now.Hour <= 5 Then aDate = DateAdd("D", -1, Now.Date)
                If SDate.Value <> aDate Then
                    SDate.Value = aDate
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            SolD = SolNet.Text
            SolPay = SolNet.Text
            ' A cash sale records the whole net as paid in cash, so PCash, SolD and Payment all
            ' equal SolNet, and the credit and debit amounts are 0.
            PCash = SolD : PCredit = 0 : PDebit = 0 : Payment = SolD
            PayE = "Cash"
            Send = True
            Save(True)
            If Ok = True Then
                New_Edit(18) = True
                NumRec = 0
                Fill_Card(True)
            End If
        End If
        BBarCode.Focus()
    End Sub
    Private Sub CmdCredit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdCredit.Click
        If MsgBox(LMessage(37), Microsoft.VisualBasic.MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.Question, STitle) = Microsoft.VisualBasic.MsgBoxResult.Yes Then
            If Users_EmpChk(97) = True Then
                Dim aDate As Date = Now.Date
                If Now.Hour <= 5 Then aDate = DateAdd("D", -1, Now.Date)
                If SDate.Value <> aDate Then
                    SDate.Value = aDate
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            SolD = SolNet.Text
            SolPay = SolNet.Text
            ' A card sale puts the whole net in PCredit, and Payment stays 0.
            PCredit = SolD : PCash = 0 : PDebit = 0 : Payment = 0
            PayE = "Credit"
            Send = True
            Save(True)
            If Ok = True Then
                New_Edit(18) = True
                NumRec = 0
                Fill_Card(True)
            End If
        End If
        BBarCode.Focus()
    End Sub
    Private Sub CmdAccount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdAccount.Click
        If MsgBox(LMessage(37), Microsoft.VisualBasic.MsgBoxStyle.YesNo + Microsoft.VisualBasic.MsgBoxStyle.Question, STitle) = Microsoft.VisualBasic.MsgBoxResult.Yes Then
            If Users_EmpChk(97) = True Then
                Dim aDate As Date = Now.Date
                If Now.Hour <= 5 Then aDate = DateAdd("D", -1, Now.Date)
                If SDate.Value <> aDate Then
                    SDate.Value = aDate
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If
            ' Unlike cash and card, an account sale sets no payment amounts here. It keeps the
            ' values already in SolD, SolPay and the P fields, and the slip prints SName for it.
            PayE = "Debit"
            Send = True
            Save(True)
            If Ok = True Then
                New_Edit(18) = True
                NumRec = 0
                Fill_Card(True)
            End If
        End If
        BBarCode.Focus()
    End Sub
    Private Sub CmdAddOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CmdAddOrder.Click
        On Error Resume Next
        Dim I, T As Integer
        With OldDG
            For I = 0 To DG1.RowCount - 1
                ' Only DG1 rows with text in column 2 are appended to OldDG, copying all 19
                ' columns from 0 to 18. The button turns yellow once any row has been moved.
                If DG1.Item(2, I).Value <> "" Then
                    .RowCount += 1
                    CmdAddOrder.BackColor = Color.Yellow
                    .Item(0, .RowCount - 1).Value = DG1.Item(0, I).Value
                    .Item(1, .RowCount - 1).Value = DG1.Item(1, I).Value
                    .Item(2, .RowCount - 1).Value = DG1.Item(2, I).Value
                    .Item(3, .RowCount - 1).Value = DG1.Item(3, I).Value
                    .Item(4, .RowCount - 1).Value = DG1.Item(4, I).Value
                    .Item(5, .RowCount - 1).Value = DG1.Item(5, I).Value
                    .Item(6, .RowCount - 1).Value = DG1.Item(6, I).Value
                    .Item(7, .RowCount - 1).Value = DG1.Item(7, I).Value
                    .Item(8, .RowCount - 1).Value = DG1.Item(8, I).Value
                    .Item(9, .RowCount - 1).Value = DG1.Item(9, I).Value
                    .Item(10, .RowCount - 1).Value = DG1.Item(10, I).Value
                    .Item(11, .RowCount - 1).Value = DG1.Item(11, I).Value
                    .Item(12, .RowCount - 1).Value = DG1.Item(12, I).Value
                    .Item(13, .RowCount - 1).Value = DG1.Item(13, I).Value
                    .Item(14, .RowCount - 1).Value = DG1.Item(14, I).Value
                    .Item(15, .RowCount - 1).Value = DG1.Item(15, I).Value
                    .Item(16, .RowCount - 1).Value = DG1.Item(16, I).Value
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, I).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, I).Value
                End If
            Next
        End With
        ' Removing row 0 once for each row counted at the start empties DG1. The grid is then
        ' refilled with 50 blank rows and both totals are rebuilt, with DG2 counting only rows
        ' that have a column-2 value.
        For T = 0 To DG1.RowCount - 1
            DG1.Rows.RemoveAt(0)
        Next
        DG1.RowCount += 50
        SumNumbers(1, False)
        SumNumbers(2, True)
    End Sub
    Private Sub CmdCalc_Click(sender As Object, e As EventArgs) Handles CmdCalc.Click
        Dim cslc As New Calculator
        If cslc.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            ' The calculator result is applied only when the current cell is in column 8 or
            ' higher. It is placed in Text1 and written to the cell through PSetCellValue.
            If DG1.Rows.Count > 0 AndAlso DG1.CurrentCell IsNot Nothing AndAlso DG1.CurrentCell.ColumnIndex >= 8 Then
                Text1.Text = cslc.LBlDisplay.Text
                Text1.Visible = True
                PSetCellValue(DG1.CurrentCell.ColumnIndex, DG1.CurrentRow.Index)
            End If
        End If
        BBarCode.Focus()
    End Sub
End Class
