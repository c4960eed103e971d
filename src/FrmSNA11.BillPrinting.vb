' Draws a narrow sales receipt onto one print page, top to bottom. The parts are the logo or first
' header line, the other header lines, then the invoice number, customer and address. Below them
' come a table of the item rows in DG, a totals block for discount, VAT and extra, and the final,
' received and remaining amounts. Last are a date/salesman stamp and footer lines.
' PrintPageHandler2 runs as a PrintPage handler and keeps its running vertical position in the
' field Y1, resetting it at the start of each call. It also overwrites the shared gStr and reads
' lookups through DS, clearing DS after each one.
Imports Microsoft.VisualBasic
Imports System
Imports System.Math
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.IO
Imports System.Data.SQLite

Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Running vertical offset of the next thing to draw. Each block draws at Y1 and then adds the
    ''' height it used, so the order of blocks decides the layout.
    ''' </summary>
    Dim Y1 As Integer

    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' MGTotal is the unit price printed for a row and MCTotal its line total; both are
        ' recomputed for each printed row.
        Dim MGTotal As Double
        Dim MCTotal As Double

        Dim y As Integer
        Dim Prn1Font As New Font("Tahoma", 8)
        Dim Prn1FontB As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Prn8FontB As New Font("Tahoma", 14, FontStyle.Bold)
        Dim Prn3FontB As New Font("Tahoma", 10, FontStyle.Bold)

        ' One StringFormat serves every draw, and its Alignment is set again before each one. With
        ' DirectionRightToLeft, Near places text at the right edge of its rectangle and Far at the
        ' left. Text too long for its box ends in an ellipsis.
        Dim objFormat As New StringFormat()
        objFormat.Alignment = StringAlignment.Center
        objFormat.LineAlignment = StringAlignment.Center
        objFormat.Trimming = StringTrimming.EllipsisCharacter
        objFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft

        ' Nettotal sums the printed line totals; MDGTotal holds each derived total in the totals
        ' block.
        Dim Nettotal As Double = 0
        Dim MDGTotal As Double = 0

        Dim RWH As Integer = 0
        y = 0

        Dim DisTotal As Double = 0

        ' With a logo file, it is drawn 135 by 100 at (70, 5) and content starts at 110. Without
        ' one, content starts at 10.
        If File.Exists(Application.StartupPath & "\Logo.Png") Then
            Using LogoImg As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImg, 70, 5, 135, 100)
            End Using
            Y1 = 110
        Else
            Y1 = 10
        End If

        objFormat.Alignment = StringAlignment.Center

        ' The large first header line is drawn only when there is no logo (Y1 still 10), so the
        ' logo takes its place.
        If Users_ACC_T_Users_Header(0) <> "" And Y1 = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Prn8FontB, Brushes.Black, New RectangleF(5, Y1, 265, 20), objFormat)
            Y1 += 20
        End If

        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 265, 15), objFormat)
            Y1 += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 265, 15), objFormat)
            Y1 += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 265, 15), objFormat)
            Y1 += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 265, 15), objFormat)
            Y1 += 15
        End If

        e.Graphics.DrawString("فاتورة مبيعات", Prn3FontB, Brushes.Black, New RectangleF(5, Y1, 265, 15), objFormat)
        Y1 += 15

        ' The number is drawn at a point (x 30) rather than in a rectangle, so its alignment is
        ' taken from that point.
        objFormat.Alignment = StringAlignment.Far
        Y1 += 10
        e.Graphics.DrawString("رقم : " & NumInv.Text, Prn8FontB, Brushes.Black, 30, Y1, objFormat)

        ' A rectangle one unit tall serves as a horizontal rule under the number.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y1 + 20, 265, 1))

        objFormat.Alignment = StringAlignment.Near

        ' The customer name gets a 30-tall box starting on the rule; adding 50 clears the number
        ' line and that box.
        e.Graphics.DrawString("الزبون : " & SName.Text, Prn1FontB, Brushes.Black, New RectangleF(5, Y1 + 20, 260, 30), objFormat)
        Y1 += 50

        ' The address line is the Note text when there is one; otherwise it is built from the
        ' ACC_A row of SCode, with quotes doubled for the SQL literal.
        gStr = Note.Text
        If gStr = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString()
                ' Addr1 to Addr4 and Phone3 are joined with " / ", and empty parts are skipped.
                ' For example, Addr1 "", Addr2 "A", Addr3 "B" and the rest empty give "A / B".
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString() <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
                Else
                    If gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString() <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString()
                    End If
                End If

                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString() <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                Else
                    If gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString() <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString()
                    End If
                End If

                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString() <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                Else
                    If gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString() <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString()
                    End If
                End If

                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString() <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                Else
                    If gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString() <> "" Then
                        gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString()
                    End If
                End If

            End If
            ' Clears the rows just read, so they are not left in DS for the next lookup.
            DS.Clear()
        End If

        ' The address gets a 40-tall centred box, room for about two lines at this font.
        If gStr <> "" Then
            objFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, Prn1Font, Brushes.Black, New RectangleF(5, Y1, 265, 40), objFormat)
            Y1 += 40
        End If

        ' Users_EmpChk(93) chooses the table style. True boxes every cell, and False draws only
        ' horizontal rules. The columns are total (x 5, width 50), unit price (55, 45), quantity
        ' (100, 30) and item (130, 140), 265 wide in all.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y1, 265, 1))
        End If

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y1, 50, 20))
        objFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", Prn1FontB, Brushes.Black, New RectangleF(5, Y1, 50, 20), objFormat)

        '-----------إفرادي
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, Y1, 45, 20))
        objFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", Prn1FontB, Brushes.Black, New RectangleF(55, Y1, 45, 20), objFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, Y1, 30, 20))
        objFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", Prn1FontB, Brushes.Black, New RectangleF(100, Y1, 30, 20), objFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, Y1, 140, 20))
        objFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", Prn1FontB, Brushes.Black, New RectangleF(130, Y1, 140, 20), objFormat)

        Y1 += 20
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y1, 265, 1))
        End If
        With DG
            ' Rows whose column 2 is empty print nothing but their rule.
            For RWH = 0 To .RowCount - 1
                If .Item(2, RWH).Value <> "" Then
                    ' Four price cases, each rounded to Users_Digits. With price 100 in column 12,
                    ' column 10 at 10 and column 11 at 15: Audit, VAT and check 5 give 115, price
                    ' plus the column-11 percent. Adding check 20 gives 90 + 13.5 = 103.5, since
                    ' the column-10 percent is taken off before the column-11 percent is added.
                    ' Check 20 alone gives 90, and any other case gives 100.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                        MGTotal = Math.Round(Val(.Item(12, RWH).Value) + (Val(.Item(12, RWH).Value) * Val(.Item(11, RWH).Value) / 100), Users_Digits)
                    ElseIf Audit.Checked = True And MVAT <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                        MGTotal = Math.Round(Val(.Item(12, RWH).Value) - (Val(.Item(12, RWH).Value) * Val(.Item(10, RWH).Value) / 100) + (Val(.Item(12, RWH).Value) - (Val(.Item(12, RWH).Value) * Val(.Item(10, RWH).Value) / 100)) * Val(.Item(11, RWH).Value) / 100, Users_Digits)
                    ElseIf Users_Check(20) = True Then
                        MGTotal = Math.Round(Val(.Item(12, RWH).Value) - Val(.Item(12, RWH).Value) * Val(.Item(10, RWH).Value) / 100, Users_Digits)
                    Else
                        MGTotal = Math.Round(Val(.Item(12, RWH).Value), Users_Digits)
                    End If

                    ' In the same VAT-inclusive mode the line total is column 13 plus column 14;
                    ' otherwise it is column 13 alone.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Then
                        MCTotal = Math.Round(Val(.Item(13, RWH).Value) + Val(.Item(14, RWH).Value), Users_Digits)
                    Else
                        MCTotal = Math.Round(Val(.Item(13, RWH).Value), Users_Digits)
                    End If

                    ' Nettotal grows by the line total as printed, after rounding, so the first
                    ' total matches the sum of the shown lines.
                    Nettotal += MCTotal
                    DisTotal += Val(.Item(14, RWH).Value)

                    ' Users_Check(27) prints the Stock_A NameE of the item under its name. This
                    ' makes the row 50 tall, or 70 with a note in column 15. Without it, rows are
                    ' 30 tall, or 50 with a note. The Y1 steps in each branch add up to the same
                    ' heights: 30 + 20 (+ 20), and 10 + 20 (+ 20).
                    If Users_Check(27) = True Then
                        If .Item(15, RWH).Value <> "" Then y = 70 Else y = 50
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y1, 50, y))
                        objFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(MCTotal, Prn1Font, Brushes.Black, New RectangleF(5, Y1, 50, y), objFormat)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, Y1, 45, y))
                        objFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(MGTotal, Prn1Font, Brushes.Black, New RectangleF(55, Y1, 45, y), objFormat)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, Y1, 30, y))
                        objFormat.Alignment = StringAlignment.Center
                        ' Users_Check(11) chooses column 8 or column 9 as the printed quantity.
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(CStr(.Item(8, RWH).Value), Prn1FontB, Brushes.Black, New RectangleF(100, Y1, 30, y), objFormat)
                        Else
                            e.Graphics.DrawString(CStr(.Item(9, RWH).Value), Prn1FontB, Brushes.Black, New RectangleF(100, Y1, 30, y), objFormat)
                        End If

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, Y1, 140, y))
                        objFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, RWH).Value, Prn1Font, Brushes.Black, New RectangleF(130, Y1, 140, 30), objFormat)
                        ' One Stock_A query is run for each printed row, with the code in column 2
                        ' quoted as a literal.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, RWH).Value.ToString(), "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            objFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString(), Prn1Font, Brushes.Black, New RectangleF(130, Y1 + 30, 140, 20), objFormat)
                        End If
                        DS.Clear()
                        ' Moves below the name line. The optional note then takes a further 20,
                        ' and the 20 added after the branch ends the row.
                        Y1 += 30
                        If .Item(15, RWH).Value <> "" Then
                            objFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(CStr(.Item(15, RWH).Value), Prn1Font, Brushes.Black, New RectangleF(130, Y1 + 20, 140, 20), objFormat)
                            Y1 += 20
                        End If
                    Else
                        If .Item(15, RWH).Value <> "" Then
                            y = 50
                        Else
                            y = 30
                        End If
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y1, 50, y))
                        ' Without the second name, the note sits 30 below the row top, in the
                        ' space the second name takes in the other layout.
                        objFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(MCTotal, Prn1Font, Brushes.Black, New RectangleF(5, Y1, 50, y), objFormat)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, Y1, 45, y))
                        objFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(MGTotal, Prn1Font, Brushes.Black, New RectangleF(55, Y1, 45, y), objFormat)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, Y1, 30, y))
                        objFormat.Alignment = StringAlignment.Center
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(CStr(.Item(8, RWH).Value), Prn1FontB, Brushes.Black, New RectangleF(100, Y1, 30, y), objFormat)
                        Else
                            e.Graphics.DrawString(CStr(.Item(9, RWH).Value), Prn1FontB, Brushes.Black, New RectangleF(100, Y1, 30, y), objFormat)
                        End If
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, Y1, 140, y))
                        objFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, RWH).Value, Prn1Font, Brushes.Black, New RectangleF(130, Y1, 140, 30), objFormat)
                        If .Item(15, RWH).Value <> "" Then
                            objFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(CStr(.Item(15, RWH).Value), Prn1Font, Brushes.Black, New RectangleF(130, Y1 + 30, 140, 20), objFormat)
                            Y1 += 20
                        End If

                        Y1 += 10
                    End If
                    Y1 += 20
                End If
                If Users_EmpChk(93) = False Then
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y1, 265, 1))
                End If
            Next
        End With
        objFormat.Alignment = StringAlignment.Near
        ' The first total is labelled VAT-inclusive with Audit, VAT and check 5, or without Audit
        ' whenever MVAT is not 0. It is labelled VAT-exclusive for any other nonzero MVAT, and as
        ' a plain total when MVAT is 0.
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And MVAT <> 0) Then
            e.Graphics.DrawString("المجموع شامل الضريبة", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
        ElseIf MVAT <> 0 Then
            e.Graphics.DrawString("المجموع بدون الضريبة", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
        ElseIf MVAT = 0 Then
            e.Graphics.DrawString("المجموع فقط", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
        End If
        ' The amount goes in the 60-wide box at the far left, beside its label.
        e.Graphics.DrawString(CStr(Math.Round(Nettotal, Users_Digits)), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 60, 20), objFormat)
        ' A nonzero SolH adds a discount line, printed with a trailing minus, and a total after
        ' discount.
        If Val(SolH.Text) <> 0 Then
            Y1 += 20
            e.Graphics.DrawString("حسم ممنوح", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
            e.Graphics.DrawString(SolH.Text & "-", Prn1Font, Brushes.Black, New RectangleF(5, Y1, 60, 20), objFormat)
            Y1 += 20
            MDGTotal = Nettotal - Val(SolH.Text)
            e.Graphics.DrawString("المجموع بعد الحسم", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
            e.Graphics.DrawString(CStr(Math.Round(MDGTotal, Users_Digits)), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 60, 20), objFormat)
        End If
        ' The second total is the opposite of the first. In the inclusive case it is Nettotal less
        ' SolH less MVAT: 115 − 5 − 15 = 95. Otherwise it is Nettotal less SolH plus MVAT: 100 − 0
        ' + 15 = 115.
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And MVAT <> 0) Then
            Y1 += 20
            MDGTotal = Nettotal - Val(SolH.Text) - MVAT
            e.Graphics.DrawString("المجموع بدون الضريبة", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
            e.Graphics.DrawString(CStr(Math.Round(MDGTotal, Users_Digits)), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 60, 20), objFormat)
        ElseIf MVAT <> 0 Then
            Y1 += 20
            MDGTotal = Nettotal - Val(SolH.Text) + MVAT
            e.Graphics.DrawString("المجموع شامل الضريبة", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
            e.Graphics.DrawString(CStr(Math.Round(MDGTotal, Users_Digits)), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 60, 20), objFormat)
        End If
        If MVAT <> 0 Then
            Y1 += 20
            ' The VAT line shows the rate from Users_ACC_T_VAT in parentheses only when that rate
            ' is not 0.
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("ضريبة القيمة المضافة", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
            Else
                e.Graphics.DrawString("ضريبة القيمة المضافة (" & CStr(Users_ACC_T_VAT) & "%" & ")", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
            End If
            e.Graphics.DrawString(CStr(MVAT), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 60, 20), objFormat)
        End If
        ' SolOther is printed as its text, only when its value is nonzero.
        If Val(SolOther.Text) <> 0 Then
            Y1 += 20

            e.Graphics.DrawString("الإضافي", Prn1Font, Brushes.Black, New RectangleF(65, Y1, 205, 20), objFormat)
            e.Graphics.DrawString(SolOther.Text, Prn1Font, Brushes.Black, New RectangleF(5, Y1, 60, 20), objFormat)
        End If

        ' The final total is SolNet's text, boxed. The lines after it are placed at fixed offsets
        ' from Y1 (20, 40, 60, 80, 100), and Y1 is not advanced between them.
        e.Graphics.DrawString("المجموع النهائي", Prn3FontB, Brushes.Black, New RectangleF(65, Y1 + 20, 205, 20), objFormat)
        e.Graphics.DrawString(SolNet.Text, Prn3FontB, Brushes.Black, New RectangleF(5, Y1 + 20, 100, 20), objFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y1 + 20, 100, 20))

        ' The labels mean received and remaining; the values of tColor and tMensure are printed
        ' beside them as they are.
        e.Graphics.DrawString("المقبوض", Prn1FontB, Brushes.Black, New RectangleF(65, Y1 + 40, 205, 20), objFormat)
        e.Graphics.DrawString(tColor, Prn1FontB, Brushes.Black, New RectangleF(5, Y1 + 40, 60, 20), objFormat)
        e.Graphics.DrawString("الباقي", Prn1FontB, Brushes.Black, New RectangleF(65, Y1 + 60, 205, 20), objFormat)
        e.Graphics.DrawString(tMensure, Prn1FontB, Brushes.Black, New RectangleF(5, Y1 + 60, 60, 20), objFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y1 + 80, 265, 1))
        objFormat.Alignment = StringAlignment.Center

        ' The stamp is the current short date and time, followed by the salesman when SalesMan is
        ' filled; it overwrites gStr.
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, Prn1FontB, Brushes.Black, New RectangleF(5, Y1 + 100, 265, 20), objFormat)

        ' 140 moves Y1 past the stamp line so that the footer lines start below it.
        Y1 += 140
        objFormat.Alignment = StringAlignment.Center
        For i As Integer = 0 To 4
            If Users_ACC_T_Users_Footer(i) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(i), Prn1Font, Brushes.Black, New RectangleF(5, Y1, 265, 15), objFormat)
                Y1 += 15
            End If
        Next

        ' The whole receipt is one page, however many rows DG has.
        e.HasMorePages = False

        ' The fonts and StringFormat are created on each call, so they are disposed here at the
        ' end of it.
        Prn1Font.Dispose()
        Prn1FontB.Dispose()
        Prn8FontB.Dispose()
        Prn3FontB.Dispose()
        objFormat.Dispose()
    End Sub


End Class
