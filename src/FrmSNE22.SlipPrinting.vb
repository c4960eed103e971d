' Draws a single-page payment slip when attached to a PrintDocument's PrintPage event. The slip
' has the invoice number at top left, a payment label chosen by PayE at a fixed x position, and a
' bold customer line that uses SName.Text for "Debit" and Customer.Text for any other value. Below
' that, three boxed cells on the row at y 50 (x 5 to 270) show SolNet.Text, tColor and tMensure,
' left-aligned because Near replaces the earlier Center setting, with overflow trimmed to an
' ellipsis. A final centered line holds the current short date and time, followed by SalesMan.Text
' when that box is not empty. HasMorePages is False so printing stops after this page, and the
' fonts and StringFormat made per call are disposed.
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form

    'IMPOSTAZIONI DI STAMPA
    Private Sub PrintPageHandler1(ByVal sender As Object,
    ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        'usati per le descrizioni
        Dim MyFont8 As New Font("Tahoma", 8)
        Dim MyFont8B As New Font("Tahoma", 8, FontStyle.Bold)

        Dim MyStringFormat As New StringFormat
        MyStringFormat.Alignment = StringAlignment.Center
        MyStringFormat.LineAlignment = StringAlignment.Center
        MyStringFormat.Trimming = StringTrimming.EllipsisCharacter
        MyStringFormat.Alignment = StringAlignment.Near

        e.Graphics.DrawString("No : " + NumInv.Text, MyFont8, Brushes.Black, 30, 10, MyStringFormat)

        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", MyFont8, Brushes.Black, 220, 10, MyStringFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", MyFont8, Brushes.Black, 180, 10, MyStringFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", MyFont8, Brushes.Black, 200, 10, MyStringFormat)
        End If

        If PayE = "Debit" Then
            e.Graphics.DrawString("Customer : " + SName.Text, MyFont8B, Brushes.Black, New RectangleF(5, 30, 260, 20), MyStringFormat)
        Else
            e.Graphics.DrawString("Customer : " + Customer.Text, MyFont8B, Brushes.Black, New RectangleF(5, 30, 260, 20), MyStringFormat)
        End If

        gStr = "Req : " + SolNet.Text
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, 50, 100, 20))
        e.Graphics.DrawString(gStr, MyFont8B, Brushes.Black, New RectangleF(5, 50, 100, 20), MyStringFormat)


        gStr = "Rec : " + tColor
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(105, 50, 100, 20))
        e.Graphics.DrawString(gStr, MyFont8B, Brushes.Black, New RectangleF(105, 50, 100, 20), MyStringFormat)


        gStr = "Ref : " + tMensure
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(205, 50, 65, 20))
        e.Graphics.DrawString(gStr, MyFont8B, Brushes.Black, New RectangleF(205, 50, 65, 20), MyStringFormat)
        MyStringFormat.Alignment = StringAlignment.Center

        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString + " " + Now.ToShortTimeString + " - " + SalesMan.Text
        Else
            gStr = Now.ToShortDateString + " " + Now.ToShortTimeString
        End If

        e.Graphics.DrawString(gStr, MyFont8B, Brushes.Black, New RectangleF(5, 70, 265, 60), MyStringFormat)

        ' Indicate that this is the last page to print
        e.HasMorePages = False
        MyFont8.Dispose() : MyFont8B.Dispose() : MyStringFormat.Dispose()
    End Sub

End Class
