' Handles the customer, payment and order buttons of the point-of-sale form and prints the
' receipt. Choosing a customer opens FrmALA2 and loads the picked account's number, name,
' discount, sale price and salesman from ACC_A. The cash, card and account buttons share one flow:
' confirm, optionally move the sale date to the business day, set the payment fields and PayE,
' call Save, and start a new card with Fill_Card when Ok is true. CmdAddOrder moves the filled DG1
' rows into OldDG and resets DG1, and PrintPageHandler1 draws a one-page slip from PayE, the
' customer, tMensure, tColor, SolNet and the salesman.
Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------------
    Private Sub CmdCustomer_Click(sender As Object, e As EventArgs) Handles CmdCustomer.Click
        Dim Frm As New FrmALA2
        '-------------------------------------------------------
        MdlConnection.tCode = ""
        MdlConnection.tName = ""
        '-------------------------------------------------------
        i = Frm.ShowDialog(Me)
        ' Any result other than OK or Yes leaves the current customer untouched.
        If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then '-- Edit Or New
            Dim Ds As New DataSet
            CCode = Frm.DG(1, Frm.DG.CurrentRow.Index).Value
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & CCode.Replace("'", "''") & "' And [Mos] = 1", "ACC_A", Ds)
            ' Only accounts with Mos = 1 load. With no match, CCode still holds the picked code
            ' while NCustomer and the name keep their old values.
            If Ds.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = Ds.Tables("ACC_A").Rows(0).Item("Number").ToString
                Customer.Text = Ds.Tables("ACC_A").Rows(0).Item("Name").ToString
                Discount = Ds.Tables("ACC_A").Rows(0).Item("Discount").ToString
                TSale.Text = Ds.Tables("ACC_A").Rows(0).Item("TSale").ToString
                If Ds.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then SalesMan.Text = Ds.Tables("ACC_A").Rows(0).Item("KindR").ToString
            End If
            Ds.Clear()
        End If
        BBarCode.Focus()
    End Sub
    '----------------------------------------------------------------
    Private Sub CmdDraftSave_Click(sender As Object, e As EventArgs) Handles CmdDraftSave.Click
        ' Saves through S_Save with Send cleared and, unlike the payment buttons, does not start a
        ' new card afterwards.
        Send = False
        S_Save(True)   '--Edit
    End Sub

    Private Sub CmdCash_Click(sender As Object, e As EventArgs) Handles CmdCash.Click
        If MsgBox(LMessage(37), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            ' With Users_EmpChk(97) set, the sale date is forced to the business day, so from
            ' midnight through 5:59 the previous day is used: at 02:30 on the 10th the date
            ' becomes the 9th. Read_PayTime_Stock_F runs only when the date actually changes.
            If Users_EmpChk(97) = True Then
                Dim MyNow As DateTime = Now.Date
                If Now.Hour <= 5 Then MyNow = DateAdd("D", -1, Now.Date)
                If Me.SDate.Value <> MyNow Then
                    Me.SDate.Value = MyNow
                    Read_PayTime_Stock_F("نقاط البيع", Me.SDate.Value, Me.TPay.Text, Me.PayTime.Text)
                End If
            End If
            ' The whole net total is taken as cash, so Payment equals SolD and PCredit and PDebit
            ' are 0.
            SolD = SolNet.Text
            SolPay = SolNet.Text
            PCash = SolD
            PCredit = 0
            PDebit = 0
            Payment = SolD
            PayE = "Cash"
            Send = True
            Save(True)   '--Edit
            ' Only when Ok is true after Save are NumRec cleared and the card refilled for a new
            ' sale; otherwise the entries stay on screen.
            If Ok Then
                MdlConnection.New_Edit(18) = True
                NumRec = 0
                Fill_Card(True)   '---- Add
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdCredit_Click(sender As Object, e As EventArgs) Handles CmdCredit.Click
        If MsgBox(LMessage(37), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            If Users_EmpChk(97) = True Then
                Dim MyNow As DateTime = Now.Date
                If Now.Hour <= 5 Then MyNow = DateAdd("D", -1, Now.Date)
                If Me.SDate.Value <> MyNow Then
                    Me.SDate.Value = MyNow
                    Read_PayTime_Stock_F("نقاط البيع", Me.SDate.Value, Me.TPay.Text, Me.PayTime.Text)
                End If
            End If
            SolD = SolNet.Text
            SolPay = SolNet.Text
            ' The net total is recorded as a card payment while Payment stays 0, unlike the cash
            ' flow, where it equals SolD.
            PCredit = SolD
            PCash = 0
            PDebit = 0
            Payment = 0
            PayE = "Credit"
            Send = True
            Save(True)   '--Edit
            If Ok Then
                MdlConnection.New_Edit(18) = True
                NumRec = 0
                Fill_Card(True)   '---- Add
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdAccount_Click(sender As Object, e As EventArgs) Handles CmdAccount.Click
        If MsgBox(LMessage(37), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            If Users_EmpChk(97) = True Then
                Dim MyNow As DateTime = Now.Date
                If Now.Hour <= 5 Then MyNow = DateAdd("D", -1, Now.Date)
                If Me.SDate.Value <> MyNow Then
                    Me.SDate.Value = MyNow
                    Read_PayTime_Stock_F("نقاط البيع", Me.SDate.Value, Me.TPay.Text, Me.PayTime.Text)
                End If
            End If
            ' Only PayE is set here, so SolD, SolPay, Payment and the P fields keep whatever they
            ' held when Save runs.
            PayE = "Debit"
            Send = True
            Save(True)     '--Edit
            If Ok Then
                MdlConnection.New_Edit(18) = True
                NumRec = 0
                Fill_Card(True)   '---- Add
            End If
        End If
        BBarCode.Focus()
    End Sub

    Private Sub CmdAddOrder_Click(sender As Object, e As EventArgs) Handles CmdAddOrder.Click
        On Error Resume Next
        Dim i, j As Integer

        With OldDG
            For i = 0 To DG1.RowCount - 1
                ' Rows with an empty code in column 2 are skipped. All 19 columns of each filled
                ' row go to a new OldDG row, and the button turns yellow once any row is moved.
                If DG1.Item(2, i).Value <> "" Then
                    .RowCount += 1
                    Me.CmdAddOrder.BackColor = Color.Yellow
                    .Item(0, .RowCount - 1).Value = DG1.Item(0, i).Value
                    .Item(1, .RowCount - 1).Value = DG1.Item(1, i).Value
                    .Item(2, .RowCount - 1).Value = DG1.Item(2, i).Value
                    .Item(3, .RowCount - 1).Value = DG1.Item(3, i).Value
                    .Item(4, .RowCount - 1).Value = DG1.Item(4, i).Value
                    .Item(5, .RowCount - 1).Value = DG1.Item(5, i).Value
                    .Item(6, .RowCount - 1).Value = DG1.Item(6, i).Value
                    .Item(7, .RowCount - 1).Value = DG1.Item(7, i).Value
                    .Item(8, .RowCount - 1).Value = DG1.Item(8, i).Value
                    .Item(9, .RowCount - 1).Value = DG1.Item(9, i).Value
                    .Item(10, .RowCount - 1).Value = DG1.Item(10, i).Value
                    .Item(11, .RowCount - 1).Value = DG1.Item(11, i).Value
                    .Item(12, .RowCount - 1).Value = DG1.Item(12, i).Value
                    .Item(13, .RowCount - 1).Value = DG1.Item(13, i).Value
                    .Item(14, .RowCount - 1).Value = DG1.Item(14, i).Value
                    .Item(15, .RowCount - 1).Value = DG1.Item(15, i).Value
                    .Item(16, .RowCount - 1).Value = DG1.Item(16, i).Value
                    .Item(17, .RowCount - 1).Value = DG1.Item(17, i).Value
                    .Item(18, .RowCount - 1).Value = DG1.Item(18, i).Value
                End If
            Next
            ' RowCount is read once when the loop starts, so removing index 0 that many times
            ' empties DG1. Fifty blank rows are then added and both totals recalculated with
            ' SumNumbers.
            For j = 0 To DG1.RowCount - 1 : DG1.Rows.RemoveAt(0) : Next
            DG1.RowCount += 50
            SumNumbers(1, False)
            SumNumbers(2, True)
        End With
    End Sub

    ''' <summary>
    ''' Draws one receipt page at fixed positions, and HasMorePages is set to False so that printing
    ''' ends after it.
    ''' </summary>
    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim F2 As New Font("Tahoma", 8)
        Dim F5 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim sf As New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        '--------------------------------------------------------------
        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString("الرقم : " & NumInv.Text, F2, Brushes.Black, 30, 10, sf)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", F2, Brushes.Black, 220, 10, sf)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", F2, Brushes.Black, 180, 10, sf)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", F2, Brushes.Black, 175, 10, sf)
        End If
        sf.Alignment = StringAlignment.Near
        ' Sales on account print SName instead of the Customer text.
        If PayE = "Debit" Then
            e.Graphics.DrawString("الزبون : " & SName.Text, F5, Brushes.Black, New RectangleF(5, 30, 260, 20), sf)
        Else
            e.Graphics.DrawString("الزبون : " & Customer.Text, F5, Brushes.Black, New RectangleF(5, 30, 260, 20), sf)
        End If
        '---------------------------------------------------
        gStr = "باقي : " & tMensure
        ' Three boxed fields, 65, 100 and 100 units wide, sit side by side from x 5 to x 270.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 65, 20))
        e.Graphics.DrawString(gStr, F5, Brushes.Black, New RectangleF(5, 50, 65, 20), sf)
        '---------------------------------------------------
        gStr = "مقبوض : " & tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(70, 50, 100, 20))
        e.Graphics.DrawString(gStr, F5, Brushes.Black, New RectangleF(70, 50, 100, 20), sf)
        '---------------------------------------------------
        gStr = "مجموع : " & SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(170, 50, 100, 20))
        e.Graphics.DrawString(gStr, F5, Brushes.Black, New RectangleF(170, 50, 100, 20), sf)
        '---------------------------------------------------------------------------------------------------
        sf.Alignment = StringAlignment.Center
        '-------------------------------------------------------------------------------
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, F5, Brushes.Black, New RectangleF(5, 70, 265, 60), sf)
        '-------------------------------------------------------------------------------------
        F2.Dispose()
        F5.Dispose()
        sf.Dispose()
        e.HasMorePages = False
    End Sub

End Class
