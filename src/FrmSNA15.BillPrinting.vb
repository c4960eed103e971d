' Renders the FrmSNA15 document as a narrow single-page receipt from a PrintPage handler. A
' vertical cursor Y moves down a 265-unit strip starting at x=5 as each block is drawn. The blocks
' come in order: an optional logo and the Users_ACC_T_Users_Header lines, an address from Note or
' an ACC_A lookup, and one row per filled grid line with prices recalculated from grid columns.
' Totals, discount, MVAT, extras and the SolNet, tColor and tMensure values follow, then a
' timestamp and the footer lines. The shared DS DataSet and the global gStr serve as scratch space
' for lookups and text.
Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ends the print job after this one page by setting HasMorePages to False, so the whole
    ''' receipt must fit on a single page however many grid rows there are.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' SThData accumulates the printed line totals; SThData1 is later reused to hold the totals
        ' derived in the summary block.
        Dim SThData As Double = 0
        Dim SThData1 As Double = 0
        ' Y is the top edge of the next block, and each draw advances it by the height it used; H
        ' is the cell height of the current grid row.
        Dim Y As Integer = 0
        Dim H As Integer = 0
        Dim Font8 As New Font("Tahoma", 8)
        Dim Font8b As New Font("Tahoma", 8, FontStyle.Bold)
        Dim Font14 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim Font10 As New Font("Tahoma", 10, FontStyle.Bold)

        ' One StringFormat serves all text in right-to-left direction. Its Alignment is reset
        ' before each group because the previous block may have left it Near, Far or Center.
        ' Ellipsis trimming cuts text that overflows its box.
        Dim sf As New StringFormat

        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        sf.FormatFlags = StringFormatFlags.DirectionRightToLeft

        '---------------------------------------------------------------------------------------------
        ' The Logo Must Be Stored In The Program Folder And The Name Of The Logo Must Be Logo.Png
        '---------------------------------------------------------------------------------------------
        If IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            ' Using disposes the image right after drawing, so the file isn't kept open. The logo
            ' fills the band down to 105, which is why the cursor starts at 110 instead of 10.
            Using LogoImg As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImg, 70, 5, 135, 100)
            End Using
            Y = 110
        Else
            Y = 10
        End If
        sf.Alignment = StringAlignment.Center
        ' The first header entry prints only when no logo was drawn, because Y is 10 only in that
        ' case; header entries 1 to 4 print either way, and empty ones take no space.
        If Users_ACC_T_Users_Header(0) <> "" And Y = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), Font14, Brushes.Black, New RectangleF(5, Y, 265, 20), sf) : Y = Y + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), Font8, Brushes.Black, New RectangleF(5, Y, 265, 15), sf) : Y = Y + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), Font8, Brushes.Black, New RectangleF(5, Y, 265, 15), sf) : Y = Y + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), Font8, Brushes.Black, New RectangleF(5, Y, 265, 15), sf) : Y = Y + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), Font8, Brushes.Black, New RectangleF(5, Y, 265, 15), sf) : Y = Y + 15
        End If

        ' The fixed title sits under the header block, followed by a 10-unit gap before the
        ' document number.
        e.Graphics.DrawString("مذكرة مرتجع إخراج", Font10, Brushes.Black, New RectangleF(5, Y, 265, 15), sf) : Y = Y + 15
        sf.Alignment = StringAlignment.Far
        Y = Y + 10
        ' The number is drawn at a point rather than in a box; the rule 20 units below it
        ' separates it from the customer block.
        e.Graphics.DrawString("رقم : " & NumInv.Text, Font14, Brushes.Black, 30, Y, sf)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y + 20, 265, 1))
        sf.Alignment = StringAlignment.Near
        ' The customer box is 30 high and starts at the rule, so the cursor moves 50 to clear both
        ' the number line and this box.
        e.Graphics.DrawString("الزبون : " & SName.Text, Font8b, Brushes.Black, New RectangleF(5, Y + 20, 260, 30), sf) : Y = Y + 50
        ' gStr is shared scratch: Note text is printed as the address line, and the account
        ' address is built from ACC_A only when Note is empty.
        gStr = Note.Text
        If gStr = "" Then
            ' Single quotes in the account code are doubled so the code can sit inside the quoted
            ' SQL literal.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SCode.Text.Replace("'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
                ' Each branch pair either appends the next field after " / " or starts the string
                ' with it when nothing came before, so empty fields leave no stray separators;
                ' with only Addr2 "A" and Phone3 "B" filled, the result is "A / B".
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString <> "" Then : gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString <> "" Then : gStr = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString : End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString <> "" Then : gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString <> "" Then : gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString : End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then : gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then : gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString : End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then : gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then : gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString : End If
            End If
            ' Clears the rows of the shared DataSet once the one needed row has been read.
            DS.Clear()
        End If
        ' With no Note and no address fields, this 40-high block is skipped and takes no space.
        If gStr <> "" Then
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, Font8, Brushes.Black, New RectangleF(5, Y, 265, 40), sf) : Y = Y + 40
        End If
        '---------------------------------------------------------------------------------------------
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 265, 1))
        End If

        ' Users_EmpChk(93) switches between two table styles: when True, each header and row cell
        ' is boxed; when False, only full-width horizontal rules separate the rows. Every row uses
        ' the same x ranges: 5-55, 55-100, 100-130 and 130-270.
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 50, 20))
        End If
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", Font8b, Brushes.Black, New RectangleF(5, Y, 50, 20), sf)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, Y, 45, 20))
        End If
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", Font8b, Brushes.Black, New RectangleF(55, Y, 45, 20), sf)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, Y, 30, 20))
        End If
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", Font8b, Brushes.Black, New RectangleF(100, Y, 30, 20), sf)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, Y, 140, 20))
        End If
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", Font8b, Brushes.Black, New RectangleF(130, Y, 140, 20), sf)

        Y = Y + 20
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 265, 1))
        End If
        '---------------------------------------------------------------------------------------------
        Dim TT As Double
        Dim TT1 As Double
        With DG
            ' A row whose column 2 is empty prints nothing and leaves Y unchanged, but in rule
            ' mode it still draws a separator at that same Y.
            For i As Integer = 0 To .RowCount - 1
                If .Item(2, i).Value <> "" Then
                    ' TT, the unit price, starts from column 12. With Audit checked, MVAT nonzero
                    ' and Users_Check(5) True, column 11 is added as a percentage. If
                    ' Users_Check(20) is also True, column 10 is first taken off as a percentage
                    ' and column 11 is applied to the reduced price: 100 with 10 and 15 gives 90,
                    ' then 90 + 13.5 = 103.5. Outside that condition, Users_Check(20) alone only
                    ' takes off column 10.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                        TT = Math.Round(Val(.Item(12, i).Value) + (Val(.Item(12, i).Value) * Val(.Item(11, i).Value) / 100), Users_Digits)
                    ElseIf Audit.Checked = True And MVAT <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                        TT = Math.Round(Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(.Item(10, i).Value) / 100 + (Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(.Item(10, i).Value) / 100) * Val(.Item(11, i).Value) / 100, Users_Digits)
                    ElseIf Users_Check(20) = True Then
                        TT = Math.Round(Val(.Item(12, i).Value) - (Val(.Item(12, i).Value) * Val(.Item(10, i).Value) / 100), Users_Digits)
                    Else
                        TT = Math.Round(Val(.Item(12, i).Value), Users_Digits)
                    End If
                    ' TT1, the line total, is column 13, with column 14 added under the same
                    ' Audit, MVAT and Users_Check(5) condition; only TT1 feeds SThData.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Then
                        TT1 = Math.Round(Val(.Item(13, i).Value) + Val(.Item(14, i).Value), Users_Digits)
                    Else
                        TT1 = Math.Round(Val(.Item(13, i).Value), Users_Digits)
                    End If
                    SThData = SThData + TT1
                    SThData1 = SThData1 + Val(.Item(14, i).Value)
                    ' Users_Check(27) selects the tall layout, which adds a second item line from
                    ' Stock_A; the row is 50 high without a note in column 15 and 70 with one.
                    If Users_Check(27) = True Then
                        If .Item(15, i).Value <> "" Then : H = 70 : Else : H = 50 : End If
                        If Users_EmpChk(93) = True Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 50, H))
                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(TT1, Font8, Brushes.Black, New RectangleF(5, Y, 50, H), sf)
                        If Users_EmpChk(93) = True Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, Y, 45, H))
                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(TT, Font8, Brushes.Black, New RectangleF(55, Y, 45, H), sf)
                        If Users_EmpChk(93) = True Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, Y, 30, H))
                        End If
                        sf.Alignment = StringAlignment.Center
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, i).Value, Font8b, Brushes.Black, New RectangleF(100, Y, 30, H), sf)
                        Else
                            e.Graphics.DrawString(.Item(9, i).Value, Font8b, Brushes.Black, New RectangleF(100, Y, 30, H), sf)
                        End If
                        If Users_EmpChk(93) = True Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, Y, 140, H))
                        End If
                        sf.Alignment = StringAlignment.Near
                        ' The item name box is 30 high whatever H is, leaving the lower part of
                        ' the row for the Stock_A line or the note.
                        e.Graphics.DrawString(.Item(3, i).Value, Font8, Brushes.Black, New RectangleF(130, Y, 140, 30), sf)
                        ' One Stock_A query runs per printed row, with the item code
                        ' quote-escaped; NameE is drawn far-aligned just under the name.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & .Item(2, i).Value.ToString.Replace("'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, Font8, Brushes.Black, New RectangleF(130, Y + 30, 140, 20), sf)
                        End If
                        DS.Clear()

                        ' The cursor steps add up to H: 30 here, 20 more for a note, and the 20
                        ' after the branch give 50 without a note and 70 with one, so the next row
                        ' starts below the boxes.
                        Y = Y + 30
                        If .Item(15, i).Value <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i).Value, Font8, Brushes.Black, New RectangleF(130, Y + 20, 140, 20), sf)
                            Y = Y + 20
                        End If
                    Else
                        ' In the compact layout the row is 30 high, or 50 with a note; the steps
                        ' of 20 for the note, 10, and the shared 20 sum to H in the same way.
                        If .Item(15, i).Value <> "" Then : H = 50 : Else : H = 30 : End If
                        If Users_EmpChk(93) = True Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 50, H))
                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(TT1, Font8, Brushes.Black, New RectangleF(5, Y, 50, H), sf)
                        If Users_EmpChk(93) = True Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, Y, 45, H))
                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(TT, Font8, Brushes.Black, New RectangleF(55, Y, 45, H), sf)
                        If Users_EmpChk(93) = True Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, Y, 30, H))
                        End If
                        sf.Alignment = StringAlignment.Center
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, i).Value, Font8b, Brushes.Black, New RectangleF(100, Y, 30, H), sf)
                        Else
                            e.Graphics.DrawString(.Item(9, i).Value, Font8b, Brushes.Black, New RectangleF(100, Y, 30, H), sf)
                        End If
                        If Users_EmpChk(93) = True Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, Y, 140, H))
                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i).Value, Font8, Brushes.Black, New RectangleF(130, Y, 140, 30), sf)
                        If .Item(15, i).Value <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i).Value, Font8, Brushes.Black, New RectangleF(130, Y + 30, 140, 20), sf)
                            Y = Y + 20
                        End If
                        Y = Y + 10
                    End If
                    Y = Y + 20
                End If

                If Users_EmpChk(93) = False Then
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 265, 1))
                    '----------------------------
                End If
            Next
        End With
        sf.Alignment = StringAlignment.Near
        ' The label over the summed line totals uses the same condition that later decides whether
        ' MVAT is subtracted or added, so the label and the derived line below stay paired.
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And MVAT <> 0) Then
            e.Graphics.DrawString("المجموع شامل الضريبة", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
        ElseIf MVAT <> 0 Then
            e.Graphics.DrawString("المجموع بدون الضريبة", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
        ElseIf MVAT = 0 Then
            e.Graphics.DrawString("المجموع فقط", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
        End If
        e.Graphics.DrawString(Math.Round(SThData, Users_Digits), Font8, Brushes.Black, New RectangleF(5, Y, 60, 20), sf)
        ' A nonzero SolH prints as a negative entry, followed by the sum after the discount; Val
        ' reads non-numeric text as zero, which skips this block.
        If Val(SolH.Text) <> 0 Then
            Y = Y + 20
            e.Graphics.DrawString("حسم ممنوح", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
            e.Graphics.DrawString(SolH.Text & "-", Font8, Brushes.Black, New RectangleF(5, Y, 60, 20), sf)
            Y = Y + 20
            SThData1 = SThData - Val(SolH.Text)
            e.Graphics.DrawString("المجموع بعد الحسم", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
            e.Graphics.DrawString(Math.Round(SThData1, Users_Digits), Font8, Brushes.Black, New RectangleF(5, Y, 60, 20), sf)
        End If
        ' The second total line runs opposite to the first: with SThData 115, SolH 5 and MVAT 15,
        ' the first case prints 115 - 5 - 15 = 95 and the second prints 115 - 5 + 15 = 125.
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And MVAT <> 0) Then
            Y = Y + 20
            SThData1 = SThData - Val(SolH.Text) - MVAT
            e.Graphics.DrawString("المجموع بدون الضريبة", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
            e.Graphics.DrawString(Math.Round(SThData1, Users_Digits), Font8, Brushes.Black, New RectangleF(5, Y, 60, 20), sf)
        ElseIf MVAT <> 0 Then
            Y = Y + 20
            SThData1 = SThData - Val(SolH.Text) + MVAT
            e.Graphics.DrawString("المجموع شامل الضريبة", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
            e.Graphics.DrawString(Math.Round(SThData1, Users_Digits), Font8, Brushes.Black, New RectangleF(5, Y, 60, 20), sf)
        End If
        If MVAT <> 0 Then
            Y = Y + 20
            ' When Users_ACC_T_VAT is zero, the percentage is left out of the label; MVAT itself
            ' is printed without rounding.
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("ضريبة القيمة المضافة", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
            Else
                e.Graphics.DrawString("ضريبة القيمة المضافة (" & Users_ACC_T_VAT & "%)", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
            End If
            e.Graphics.DrawString(MVAT, Font8, Brushes.Black, New RectangleF(5, Y, 60, 20), sf)
        End If

        If Val(SolOther.Text) <> 0 Then
            Y = Y + 20
            e.Graphics.DrawString("الإضافي", Font8, Brushes.Black, New RectangleF(65, Y, 205, 20), sf)
            e.Graphics.DrawString(SolOther.Text, Font8, Brushes.Black, New RectangleF(5, Y, 60, 20), sf)
        End If
        ' The final block is drawn relative to Y without moving it: the net at Y+20 in a 100-wide
        ' box, then the tColor and tMensure values at Y+40 and Y+60, and a closing rule at Y+80.
        e.Graphics.DrawString("المجموع النهائي", Font10, Brushes.Black, New RectangleF(65, Y + 20, 205, 20), sf)
        e.Graphics.DrawString(SolNet.Text, Font10, Brushes.Black, New RectangleF(5, Y + 20, 100, 20), sf)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y + 20, 100, 20))
        e.Graphics.DrawString("المقبوض", Font8b, Brushes.Black, New RectangleF(65, Y + 40, 205, 20), sf)
        e.Graphics.DrawString(tColor, Font8b, Brushes.Black, New RectangleF(5, Y + 40, 60, 20), sf)
        e.Graphics.DrawString("الباقي", Font8b, Brushes.Black, New RectangleF(65, Y + 60, 205, 20), sf)
        e.Graphics.DrawString(tMensure, Font8b, Brushes.Black, New RectangleF(5, Y + 60, 60, 20), sf)
        '-------------------------------------------------------------------------------------------
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y + 80, 265, 1))
        '-------------------------------------------------------------------------------------------
        sf.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            ' Stamps the print time, with the salesman appended when present; Y then jumps 140 to
            ' pass the whole final block.
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If

        e.Graphics.DrawString(gStr, Font8b, Brushes.Black, New RectangleF(5, Y + 100, 265, 20), sf) : Y = Y + 140
        '-------------------------------------------------------------------------------------------
        sf.Alignment = StringAlignment.Center
        ' Footer entries 0 to 4 each take 15 units, and empty ones are skipped without leaving
        ' space.
        For i As Integer = 0 To 4
            If Users_ACC_T_Users_Footer(i) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(i), Font8, Brushes.Black, New RectangleF(5, Y, 265, 15), sf) : Y = Y + 15
            End If
        Next
        e.HasMorePages = False
        ' The fonts and the StringFormat are created again on every page call, so they are
        ' released here at its end.
        Font8.Dispose() : Font8b.Dispose() : Font14.Dispose() : Font10.Dispose() : sf.Dispose()
    End Sub
End Class
