' Prints a one-page receipt slip for the current sale. The first line is the invoice number from
' NumInv, followed by a payment label chosen by PayE. The second line names the customer. Below
' that, three boxed amounts show tMensure, tColor and SolNet. The last line is a print-time
' timestamp, with SalesMan added when it is set. The form fields must already hold the sale's
' values when the print job raises its PrintPage event.
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb
Imports System.Math
Imports System.Drawing.Printing
Imports CrystalDecisions.Shared
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    Private Sub PrintPageHandler1(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim ArFont As New System.Drawing.Font("Tahoma", 8)
        Dim ArBFont As New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)

        ' One StringFormat is reused for every string, and its Alignment is changed between
        ' blocks. So the order of these assignments decides how each block lines up. The Center
        ' set just above is overwritten here, which means the header strings are drawn with Far.
        Dim ArForma As New StringFormat
        ArForma.Alignment = StringAlignment.Center
        ArForma.LineAlignment = StringAlignment.Center
        ArForma.Trimming = StringTrimming.EllipsisCharacter
        ArForma.FormatFlags = StringFormatFlags.DirectionRightToLeft
        ArForma.Alignment = StringAlignment.Far

        Dim CRec As System.Drawing.RectangleF
        Dim ARec As Rectangle

        e.Graphics.DrawString("الرقم : " & NumInv.Text, ArFont, Brushes.Black, 30, 10, ArForma)
        ' A PayE value other than these three prints no payment label. Each label gets its own x
        ' offset because the strings differ in length.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", ArFont, Brushes.Black, 220, 10, ArForma)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", ArFont, Brushes.Black, 180, 10, ArForma)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", ArFont, Brushes.Black, 175, 10, ArForma)
        End If
        ' From here on, Near is used for the customer line and the three boxes.
        ArForma.Alignment = StringAlignment.Near
        ' Debit sales print SName.Text; other sales print Customer.Text.
        If PayE = "Debit" Then
            CRec = New RectangleF(5, 30, 260, 20) : e.Graphics.DrawString("الزبون : " & SName.Text, ArBFont, Brushes.Black, CRec, ArForma)
        Else
            CRec = New RectangleF(5, 30, 260, 20) : e.Graphics.DrawString("الزبون : " & Customer.Text, ArBFont, Brushes.Black, CRec, ArForma)
        End If

        ' The three boxes sit side by side at y=50, 20 high and 65, 100 and 100 wide, covering x=5
        ' to 270. Each outline and its text share the same bounds.
        gStr = "باقي : " & tMensure
        ARec = New Rectangle(5, 50, 65, 20) : e.Graphics.DrawRectangle(Pens.Black, ARec)
        CRec = New RectangleF(5, 50, 65, 20) : e.Graphics.DrawString(gStr, ArBFont, Brushes.Black, CRec, ArForma)
        gStr = "مقبوض : " & tColor
        ARec = New Rectangle(70, 50, 100, 20) : e.Graphics.DrawRectangle(Pens.Black, ARec)
        CRec = New RectangleF(70, 50, 100, 20) : e.Graphics.DrawString(gStr, ArBFont, Brushes.Black, CRec, ArForma)
        gStr = "مجموع : " & SolNet.Text
        ARec = New Rectangle(170, 50, 100, 20) : e.Graphics.DrawRectangle(Pens.Black, ARec)
        CRec = New RectangleF(170, 50, 100, 20) : e.Graphics.DrawString(gStr, ArBFont, Brushes.Black, CRec, ArForma)

        ' The footer is centred across the 265-wide area.
        ArForma.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            ' The timestamp is Now at print time, not the invoice's stored date.
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        CRec = New RectangleF(5, 70, 265, 60) : e.Graphics.DrawString(gStr, ArBFont, Brushes.Black, CRec, ArForma)
        ' The slip always fits on one page.
        e.HasMorePages = False
        ArFont.Dispose() : ArBFont.Dispose() : ArForma.Dispose()
    End Sub
End Class
