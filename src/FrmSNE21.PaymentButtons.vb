' Finishes a sale from the form's payment buttons and prints a small receipt. Cash, Credit and
' Account each ask for confirmation with LMessage(37) and may move SDate to the business day. They
' then set the shared payment fields and PayE and call Save(True). Only when Ok comes back set do
' they clear NumRec and call Fill_Card(True). PrintPageHandler1 reads PayE, SolNet, tColor and
' tMensure as these steps left them. CmdAddOrder moves the entered lines into OldDG and empties
' the grid, and CmdCustomer_Click loads a customer chosen in a picker.
Imports System.Data
Imports ADODB
Imports System.Windows.Forms
Imports Analog
Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    Private Sub CmdCustomer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCustomer.Click
        Dim FC As New FrmALE2
        tCode = ""
        tName = ""
        i = FC.ShowDialog(Me)
        ' Any close other than OK or Yes leaves the current customer unchanged.
        If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
            Dim DSS As New DataSet
            ' The code comes from column 1 of the picker's current row. The account is then read
            ' again with Mos = 1 to fill Number, Name, Discount and TSale.
            CCode = FC.DG.Item(1, FC.DG.CurrentRow.Index).Value
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode, "'", "''") & "' And [Mos] = 1", "ACC_A", DSS)
            If DSS.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = DSS.Tables("ACC_A").Rows(0).Item("Number").ToString
                Customer.Text = DSS.Tables("ACC_A").Rows(0).Item("Name").ToString
                Discount = DSS.Tables("ACC_A").Rows(0).Item("Discount").ToString
                TSale.Text = DSS.Tables("ACC_A").Rows(0).Item("TSale").ToString
                If DSS.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then
                    SalesMan.Text = DSS.Tables("ACC_A").Rows(0).Item("KindR").ToString
                End If
            End If
            DSS.Clear()
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdDraftSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDraftSave.Click
        ' A draft is saved with Send False, while the payment buttons set Send to True before
        ' Save.
        Send = False
        Call S_Save(True)
    End Sub

    Private Sub CmdCash_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCash.Click
        Dim DD As Date

        If MsgBox(LMessage(37), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            If Users_EmpChk(97) = True Then
                DD = Now.Date
                ' With Users_EmpChk(97) on, hours 0–5 count as the previous day: at 02:30 on the
                ' 10th DD becomes the 9th, and at 06:00 it stays the 10th. SDate and the pay time
                ' are reloaded only when the date really changes.
                If Now.Hour <= 5 Then DD = DateAdd("D", -1, Now.Date)
                If SDate.Value <> DD Then
                    SDate.Value = DD
                    Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If

            ' SolNet.Text must hold a number, because CDbl has no error handler here. The whole
            ' net is paid in cash, so 120.5 gives PCash and Payment of 120.5, with PCredit and
            ' PDebit at 0.
            SolD = CDbl(SolNet.Text)
            SolPay = CDbl(SolNet.Text)

            PCash = SolD
            PCredit = 0
            PDebit = 0
            Payment = SolD
            PayE = "Cash"

            Send = True
            Call Save(True)
            ' Ok is read after Save. When it is not set, NumRec and the card stay as they were.
            If Ok Then
                New_Edit(18) = True
                NumRec = 0
                Call Fill_Card(True)
            End If
        End If

        BBarCode.Focus()
    End Sub

    Private Sub CmdCredit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCredit.Click
        Dim DD As Date

        If MsgBox(LMessage(37), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            If Users_EmpChk(97) = True Then
                DD = Now.Date
                If Now.Hour <= 5 Then DD = DateAdd("D", -1, Now.Date)
                If SDate.Value <> DD Then
                    SDate.Value = DD
                    Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If

            SolD = CDbl(SolNet.Text)
            SolPay = CDbl(SolNet.Text)

            ' For a card payment the net goes to PCredit and Payment stays 0. PayE "Credit" prints
            ' as "(CREDIT CARD)".
            PCredit = SolD
            PCash = 0
            PDebit = 0
            Payment = 0
            PayE = "Credit"

            Send = True
            Call Save(True)
            If Ok Then
                New_Edit(18) = True
                NumRec = 0
                Call Fill_Card(True)
            End If
        End If

        BBarCode.Focus()
    End Sub

    Private Sub CmdAccount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdAccount.Click
        Dim DD As Date
        If MsgBox(LMessage(37), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            If Users_EmpChk(97) = True Then
                DD = Now.Date
                If Now.Hour <= 5 Then DD = DateAdd("D", -1, Now.Date)
                If SDate.Value <> DD Then
                    SDate.Value = DD
                    Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            End If

            ' An account sale sets only PayE, so SolD, SolPay, PCash, PCredit and PDebit keep
            ' their earlier values. "Debit" prints as "(CREDIT)", with the name taken from SName.
            PayE = "Debit"
            Send = True
            Call Save(True)
            If Ok Then
                New_Edit(18) = True
                NumRec = 0
                Call Fill_Card(True)
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdAddOrder_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next

        Dim RowIdx, J As Integer
        ' DGX refers to OldDG itself, so rows are added straight into that grid. Setting DGX to
        ' Nothing at the end only drops the local reference.
        Dim DGX As DataGridView = OldDG
        For RowIdx = 0 To DG1.RowCount - 1
            ' Only lines with a code in column 2 are carried over. Columns 0 to 18 are copied into
            ' a new last row, and the button turns yellow once any line has moved.
            If DG1.Item(2, RowIdx).Value <> "" Then
                With DGX
                    .RowCount = .RowCount + 1
                    CmdAddOrder.BackColor = Color.Yellow
                    DGX.Item(0, DGX.RowCount - 1).Value = DG1.Item(0, RowIdx).Value
                    DGX.Item(1, DGX.RowCount - 1).Value = DG1.Item(1, RowIdx).Value
                    DGX.Item(2, DGX.RowCount - 1).Value = DG1.Item(2, RowIdx).Value
                    DGX.Item(3, DGX.RowCount - 1).Value = DG1.Item(3, RowIdx).Value
                    DGX.Item(4, DGX.RowCount - 1).Value = DG1.Item(4, RowIdx).Value
                    DGX.Item(5, DGX.RowCount - 1).Value = DG1.Item(5, RowIdx).Value
                    DGX.Item(6, DGX.RowCount - 1).Value = DG1.Item(6, RowIdx).Value
                    DGX.Item(7, DGX.RowCount - 1).Value = DG1.Item(7, RowIdx).Value
                    DGX.Item(8, DGX.RowCount - 1).Value = DG1.Item(8, RowIdx).Value
                    DGX.Item(9, DGX.RowCount - 1).Value = DG1.Item(9, RowIdx).Value
                    DGX.Item(10, DGX.RowCount - 1).Value = DG1.Item(10, RowIdx).Value
                    DGX.Item(11, DGX.RowCount - 1).Value = DG1.Item(11, RowIdx).Value
                    DGX.Item(12, DGX.RowCount - 1).Value = DG1.Item(12, RowIdx).Value
                    DGX.Item(13, DGX.RowCount - 1).Value = DG1.Item(13, RowIdx).Value
                    DGX.Item(14, DGX.RowCount - 1).Value = DG1.Item(14, RowIdx).Value
                    DGX.Item(15, DGX.RowCount - 1).Value = DG1.Item(15, RowIdx).Value
                    DGX.Item(16, DGX.RowCount - 1).Value = DG1.Item(16, RowIdx).Value
                    DGX.Item(17, DGX.RowCount - 1).Value = DG1.Item(17, RowIdx).Value
                    DGX.Item(18, DGX.RowCount - 1).Value = DG1.Item(18, RowIdx).Value
                End With
            End If
        Next
        ' The loop bound is fixed when the loop starts, so removing row 0 that many times empties
        ' the grid. Then 50 blank rows are added and both totals are recalculated.
        For J = 0 To DG1.RowCount - 1
            DG1.Rows.RemoveAt(0)
        Next
        With DG1
            .RowCount = .RowCount + 50
        End With
        Call SumNumbers(1, False)
        Call SumNumbers(2, True)
        DGX = Nothing
    End Sub

    '
    ' Print
    '

    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim FontTahoma8 As New Font("Tahoma", 8)
        Dim FontBoldTahoma8 As New Font("Tahoma", 8, FontStyle.Bold)

        Dim stringFormat As New StringFormat
        stringFormat.Alignment = StringAlignment.Center
        stringFormat.LineAlignment = StringAlignment.Center
        stringFormat.Trimming = StringTrimming.EllipsisCharacter
        ' Alignment is set to Center and then to Near, so the header, customer line and boxes are
        ' left-aligned. It changes to Center only for the footer line.
        stringFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("No : " & NumInv.Text, FontTahoma8, Brushes.Black, 30, 10, stringFormat)
        ' The x-position of each payment tag moves left as the tag gets longer: 220, 200 or 180.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", FontTahoma8, Brushes.Black, 220, 10, stringFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", FontTahoma8, Brushes.Black, 180, 10, stringFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", FontTahoma8, Brushes.Black, 200, 10, stringFormat)
        End If

        ' Account sales print the name from SName, and all other sales print the Customer field.
        If PayE = "Debit" Then
            e.Graphics.DrawString("Customer : " & SName.Text, FontBoldTahoma8, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat)
        Else
            e.Graphics.DrawString("Customer : " & Customer.Text, FontBoldTahoma8, Brushes.Black, New RectangleF(5, 30, 260, 20), stringFormat)
        End If

        gStr = "Req : " & SolNet.Text
        ' Three boxed fields share the row at y=50: Req (SolNet), Rec (tColor) and Ref (tMensure).
        ' Their widths of 100, 100 and 65 run from x=5 to x=270.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, FontBoldTahoma8, Brushes.Black, New RectangleF(5, 50, 100, 20), stringFormat)

        gStr = "Rec : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, FontBoldTahoma8, Brushes.Black, New RectangleF(105, 50, 100, 20), stringFormat)

        gStr = "Ref : " & tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, FontBoldTahoma8, Brushes.Black, New RectangleF(205, 50, 65, 20), stringFormat)

        stringFormat.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, FontBoldTahoma8, Brushes.Black, New RectangleF(5, 70, 265, 60), stringFormat)

        ' The receipt fits on one page, so HasMorePages is always False. The fonts and the format
        ' are disposed before returning.
        e.HasMorePages = False
        FontTahoma8.Dispose() : FontBoldTahoma8.Dispose() : stringFormat.Dispose()
    End Sub

End Class
