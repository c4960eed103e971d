' Draws a one-page narrow receipt for FrmSNA13 in a column about 265 units wide starting at x = 5.
' From the top it draws the logo or title, the header lines, the number and customer, and an
' address taken from Note or from the ACC_A row matching SCode. Then come the column heads, one
' block per DG row whose column 2 is not empty, a totals block shaped by Audit, MVAT and several
' Users_Check flags, the print time with SalesMan, and the footer lines. The field Y holds the
' running vertical position: each block draws at Y and then advances it, and the handler resets Y
' at the start so repeated prints do not drift.
Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form
    Dim Y As Integer

    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Per row, ItemTotal is the unit figure shown and Tprice the line figure. hPrice sums
        ' Tprice over all printed rows, and ItemVAT is later reused to hold the subtotals printed
        ' under the sum.
        Dim ItemTotal As Double, ItemVAT As Double, icount As Integer
        Dim Tprice As Double, hPrice As Double
        Dim Printfont9 As New System.Drawing.Font("Tahoma", 8)
        Dim Printfont9B As New System.Drawing.Font("Tahoma", 8, FontStyle.Bold)
        Dim PrintfontTitle As New System.Drawing.Font("Tahoma", 14, FontStyle.Bold)
        Dim PrintfontName As New System.Drawing.Font("Tahoma", 10, FontStyle.Bold)
        ' The single StringFormat is shared by every draw call and its Alignment is reassigned
        ' before each group, so a new draw call must set the alignment it needs. Right-to-left and
        ' ellipsis trimming stay on throughout.
        Dim _sf As New StringFormat
        hPrice = 0
        icount = 0
        ItemVAT = 0
        _sf.Alignment = StringAlignment.Center
        _sf.LineAlignment = StringAlignment.Center
        _sf.Trimming = StringTrimming.EllipsisCharacter
        _sf.FormatFlags = StringFormatFlags.DirectionRightToLeft
        Dim i As Integer, j As Integer
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            ' Using releases the image and its file handle right after drawing. The 135 x 100 logo
            ' at (70, 5) pushes Y to 110.
            Using LogoImg As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImg, 70, 5, 135, 100)
            End Using
            Y = 110
        Else
            Y = 10
        End If
        _sf.Alignment = StringAlignment.Center
        ' The first header line prints only when Y is still 10, that is when no logo was drawn.
        If Users_ACC_T_Users_Header(0) <> "" And Y = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), PrintfontTitle, Brushes.Black, New RectangleF(5, Y, 265, 20), _sf)
            Y = Y + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Printfont9, Brushes.Black, New RectangleF(5, Y, 265, 15), _sf)
            Y = Y + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Printfont9, Brushes.Black, New RectangleF(5, Y, 265, 15), _sf)
            Y = Y + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Printfont9, Brushes.Black, New RectangleF(5, Y, 265, 15), _sf)
            Y = Y + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Printfont9, Brushes.Black, New RectangleF(5, Y, 265, 15), _sf)
            Y = Y + 15
        End If
        '---------------------------------------------
        e.Graphics.DrawString("مذكرة إخراج وتسليم", PrintfontName, Brushes.Black, New RectangleF(5, Y, 265, 15), _sf)
        Y = Y + 15
        '----------------------------------------------
        _sf.Alignment = StringAlignment.Far
        Y = Y + 10
        e.Graphics.DrawString("رقم : " & NumInv.Text, PrintfontTitle, Brushes.Black, 30, Y, _sf)
        ' A rectangle one unit high serves as a horizontal rule under the number.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y + 20, 265, 1))
        _sf.Alignment = StringAlignment.Near
        e.Graphics.DrawString("الزبون : " & SName.Text, Printfont9B, Brushes.Black, New RectangleF(5, Y + 20, 260, 30), _sf)
        ' Y moves 50 units: 20 for the number line and 30 for the customer box.
        Y = Y + 50

        '------------------------------------
        gStr = Note.Text
        If gStr = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
                ' Each later part is appended after " / " only when something precedes it,
                ' otherwise it starts the string. For example, Addr1 empty, Addr2 = A and Addr3 =
                ' B give "A / B".
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                End If
            End If
            ' DS is cleared so the ACC_A rows are gone before the row loop reuses DS for Stock_A
            ' lookups.
            DS.Clear()
        End If
        '------------------------------------
        If gStr <> "" Then
            _sf.Alignment = StringAlignment.Center
            ' A 40-unit box is reserved for the address; longer text is cut with an ellipsis by
            ' the trimming set on _sf.
            e.Graphics.DrawString(gStr, Printfont9, Brushes.Black, New RectangleF(5, Y, 265, 40), _sf)
            Y = Y + 40
        End If
        '------------------------------------
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 265, 1))
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 50, 20))
        _sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", Printfont9B, Brushes.Black, New RectangleF(5, Y, 50, 20), _sf)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, Y, 45, 20))
        _sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", Printfont9B, Brushes.Black, New RectangleF(55, Y, 45, 20), _sf)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, Y, 30, 20))
        _sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", Printfont9B, Brushes.Black, New RectangleF(100, Y, 30, 20), _sf)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, Y, 140, 20))
        _sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", Printfont9B, Brushes.Black, New RectangleF(130, Y, 140, 20), _sf)
        Y = Y + 20
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 265, 1))
        '------------------------------------
        With DG
            For i = 0 To .RowCount - 1
                ' Only rows with a non-empty column 2 are printed. The rule at the bottom of the
                ' loop is still drawn for skipped rows, at the same Y.
                If .Item(2, i).Value <> "" Then
                    ' ItemTotal cases, with 12 = 100, 10 = 10 and 11 = 15: the first gives 100 +
                    ' 15 = 115; the second gives 90 + 13.5 = 103.5; Users_Check(20) alone gives
                    ' 90; otherwise 100.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                        ItemTotal = Math.Round(Val(.Item(12, i).Value) + Val(.Item(12, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                    ElseIf Audit.Checked = True And MVAT <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                        ItemTotal = Math.Round(Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(.Item(10, i).Value) / 100 + (Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(.Item(10, i).Value) / 100) * Val(.Item(11, i).Value) / 100, Users_Digits)
                    ElseIf Users_Check(20) = True Then
                        ItemTotal = Math.Round(Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    Else
                        ItemTotal = Math.Round(Val(.Item(12, i).Value), Users_Digits)
                    End If
                    ' Column 14 is added to column 13 only under the same Audit, MVAT and
                    ' Users_Check(5) condition, for example 90 + 13.5 = 103.5; otherwise column 13
                    ' alone is used.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Then
                        Tprice = Math.Round(Val(.Item(13, i).Value) + Val(.Item(14, i).Value), Users_Digits)
                    Else
                        Tprice = Math.Round(Val(.Item(13, i).Value), Users_Digits)
                    End If
                    hPrice = hPrice + Tprice
                    ItemVAT = ItemVAT + Val(.Item(14, i).Value)
                    ' Users_Check(27) selects the taller layout with a second name line from
                    ' Stock_A. Block height icount is 70 or 50 here, and 50 or 30 in the other
                    ' layout, depending on whether column 15 has text.
                    If Users_Check(27) = True Then
                        '===========================================================
                        If .Item(15, i).Value <> "" Then
                            icount = 70
                        Else
                            icount = 50
                        End If
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 50, icount))
                        _sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(Tprice, Printfont9, Brushes.Black, New RectangleF(5, Y, 50, icount), _sf)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, Y, 45, icount))
                        _sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(ItemTotal, Printfont9, Brushes.Black, New RectangleF(55, Y, 45, icount), _sf)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, Y, 30, icount))
                        _sf.Alignment = StringAlignment.Center
                        ' The quantity cell shows column 8 when Users_Check(11) is True and column
                        ' 9 otherwise.
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, i).Value, Printfont9B, Brushes.Black, New RectangleF(100, Y, 30, icount), _sf)
                        Else
                            e.Graphics.DrawString(.Item(9, i).Value, Printfont9B, Brushes.Black, New RectangleF(100, Y, 30, icount), _sf)
                        End If


                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, Y, 140, icount))
                        _sf.Alignment = StringAlignment.Near
                        ' The name box is fixed at 30 high whatever icount is, leaving the lower
                        ' part of the block for NameE or the column 15 text.
                        e.Graphics.DrawString(.Item(3, i).Value, Printfont9, Brushes.Black, New RectangleF(130, Y, 140, 30), _sf)
                        ' Each printed row runs its own Stock_A query by the code in column 2, and
                        ' DS is cleared after each row so the next row's lookup starts empty.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i).Value), "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            _sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, Printfont9, Brushes.Black, New RectangleF(130, Y + 30, 140, 20), _sf)
                        End If
                        DS.Clear()
                        ' In this layout Y grows by 30, plus 20 when column 15 has text, plus 20
                        ' after the branch: 50 or 70 in total, matching icount.
                        Y = Y + 30
                        If .Item(15, i).Value <> "" Then
                            _sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i).Value, Printfont9, Brushes.Black, New RectangleF(130, Y + 20, 140, 20), _sf)
                            Y = Y + 20
                        End If
                        '=========================================================
                    Else
                        If .Item(15, i).Value <> "" Then
                            icount = 50
                        Else
                            icount = 30
                        End If

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 50, icount))
                        _sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(Tprice, Printfont9, Brushes.Black, New RectangleF(5, Y, 50, icount), _sf)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, Y, 45, icount))
                        _sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(ItemTotal, Printfont9, Brushes.Black, New RectangleF(55, Y, 45, icount), _sf)

                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, Y, 30, icount))
                        _sf.Alignment = StringAlignment.Center
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, i).Value, Printfont9B, Brushes.Black, New RectangleF(100, Y, 30, icount), _sf)
                        Else
                            e.Graphics.DrawString(.Item(9, i).Value, Printfont9B, Brushes.Black, New RectangleF(100, Y, 30, icount), _sf)
                        End If


                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, Y, 140, icount))
                        _sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i).Value, Printfont9, Brushes.Black, New RectangleF(130, Y, 140, 30), _sf)


                        If .Item(15, i).Value <> "" Then
                            _sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i).Value, Printfont9, Brushes.Black, New RectangleF(130, Y + 30, 140, 20), _sf)
                            Y = Y + 20
                        End If
                        ' Here Y grows by 20 when column 15 has text, plus 10, plus 20 after the
                        ' branch: 30 or 50 in total, again matching icount.
                        Y = Y + 10
                    End If
                    Y = Y + 20
                End If
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 265, 1))
            Next
        End With

        '------------------------------------
        _sf.Alignment = StringAlignment.Near
        ' The first total is labelled as including tax when MVAT is nonzero and either Audit is
        ' off, or Audit is on with Users_Check(5). With MVAT nonzero otherwise it is labelled as
        ' excluding tax, and with MVAT zero it is a plain sum.
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And MVAT <> 0) Then
            e.Graphics.DrawString("المجموع شامل الضريبة", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
        ElseIf MVAT <> 0 Then
            e.Graphics.DrawString("المجموع بدون الضريبة", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
        ElseIf MVAT = 0 Then
            e.Graphics.DrawString("المجموع فقط", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
        End If
        e.Graphics.DrawString(Math.Round(hPrice, Users_Digits), Printfont9, Brushes.Black, New RectangleF(5, Y, 60, 20), _sf)
        If Val(SolH.Text) <> 0 Then
            Y = Y + 20
            e.Graphics.DrawString("حسم ممنوح", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
            e.Graphics.DrawString(SolH.Text & "-", Printfont9, Brushes.Black, New RectangleF(5, Y, 60, 20), _sf)
            Y = Y + 20
            ' With a nonzero SolH, the discount line shows SolH followed by a minus sign, then the
            ' amount after discount; hPrice 200 and SolH 20 give 180.
            ItemVAT = hPrice - Val(SolH.Text)
            e.Graphics.DrawString("المجموع بعد الحسم", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
            e.Graphics.DrawString(Math.Round(ItemVAT, Users_Digits), Printfont9, Brushes.Black, New RectangleF(5, Y, 60, 20), _sf)
        End If
        ' The second subtotal gives the other side of the tax. If the first sum included tax, MVAT
        ' is subtracted (hPrice 230, MVAT 30 gives 200); otherwise it is added (200 + 30 = 230).
        ' SolH is taken off in both cases.
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And MVAT <> 0) Then
            Y = Y + 20
            ItemVAT = hPrice - Val(SolH.Text) - MVAT
            e.Graphics.DrawString("المجموع بدون الضريبة", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
            e.Graphics.DrawString(Math.Round(ItemVAT, Users_Digits), Printfont9, Brushes.Black, New RectangleF(5, Y, 60, 20), _sf)
        ElseIf MVAT <> 0 Then
            Y = Y + 20
            ItemVAT = hPrice - Val(SolH.Text) + MVAT
            e.Graphics.DrawString("المجموع شامل الضريبة", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
            e.Graphics.DrawString(Math.Round(ItemVAT, Users_Digits), Printfont9, Brushes.Black, New RectangleF(5, Y, 60, 20), _sf)
        End If
        If MVAT <> 0 Then
            Y = Y + 20
            ' The VAT percentage is shown in the label only when Users_ACC_T_VAT is nonzero.
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("ضريبة القيمة المضافة", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
            Else
                e.Graphics.DrawString("ضريبة القيمة المضافة (" & Users_ACC_T_VAT & "%)", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
            End If
            e.Graphics.DrawString(MVAT, Printfont9, Brushes.Black, New RectangleF(5, Y, 60, 20), _sf)
        End If
        If Val(SolOther.Text) <> 0 Then
            Y = Y + 20
            e.Graphics.DrawString("الإضافي", Printfont9, Brushes.Black, New RectangleF(65, Y, 205, 20), _sf)
            e.Graphics.DrawString(SolOther.Text, Printfont9, Brushes.Black, New RectangleF(5, Y, 60, 20), _sf)
        End If
        ' The net, received and remaining lines sit at Y + 20, Y + 40 and Y + 60, with a rule at Y
        ' + 80, and Y is not moved until the Y + 140 step below.
        e.Graphics.DrawString("المجموع النهائي", PrintfontName, Brushes.Black, New RectangleF(65, Y + 20, 205, 20), _sf)
        e.Graphics.DrawString(SolNet.Text, PrintfontName, Brushes.Black, New RectangleF(5, Y + 20, 100, 20), _sf)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y + 20, 100, 20))
        e.Graphics.DrawString("المقبوض", Printfont9B, Brushes.Black, New RectangleF(65, Y + 40, 205, 20), _sf)
        ' tColor and tMensure must be set by the caller before Print, since this handler reads
        ' those fields rather than any text box.
        e.Graphics.DrawString(tColor, Printfont9B, Brushes.Black, New RectangleF(5, Y + 40, 60, 20), _sf)

        e.Graphics.DrawString("الباقي", Printfont9B, Brushes.Black, New RectangleF(65, Y + 60, 205, 20), _sf)
        e.Graphics.DrawString(tMensure, Printfont9B, Brushes.Black, New RectangleF(5, Y + 60, 60, 20), _sf)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y + 80, 265, 1))

        '------------------------------------
        _sf.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            ' The date and time are those at the moment of printing, followed by SalesMan when it
            ' is not empty.
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, Printfont9B, Brushes.Black, New RectangleF(5, Y + 100, 265, 20), _sf)
        ' Y + 140 clears the net, received, remaining, rule and date lines before the footer
        ' starts.
        Y = Y + 140
        '------------------------------------
        _sf.Alignment = StringAlignment.Center
        For j = 0 To 4
            If Users_ACC_T_Users_Footer(j) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(j), Printfont9, Brushes.Black, New RectangleF(5, Y, 265, 15), _sf)
                Y = Y + 15
            End If
        Next

        ' HasMorePages False makes the receipt a single page whatever its length.
        e.HasMorePages = False
        ' The fonts and the StringFormat were created here, so they are disposed here.
        Printfont9.Dispose()
        Printfont9B.Dispose()
        PrintfontTitle.Dispose()
        PrintfontName.Dispose()
        _sf.Dispose()
    End Sub
End Class
