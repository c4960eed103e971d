' Draws a single-page, right-to-left receipt for a sales return onto a print page, meant for a
' narrow roll about 265 units wide starting at x = 5. The vertical cursor i moves down after each
' block: logo or first header, header lines, title, invoice number and customer, address, item
' table from the DG grid, totals, paid and remaining amounts, timestamp and footers. The position
' of every block therefore depends on how tall the earlier ones were. Customer and item details
' come from the ACC_A and Stock_A tables through Read_To_DataSet into the shared DS dataset, which
' is cleared after each lookup. HasMorePages is always set to False, so the whole receipt goes on
' one page.
Imports System.Drawing.Printing

Partial Public Class FrmSNA12

    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        Dim PageValue, TValue As Double
        Dim SolRunTotal As Double = 0
        Dim RunDigits As Integer = 0
        Dim SolRun As Double = 0
        Dim f8 As New Font("Tahoma", 8)
        Dim f8B As New Font("Tahoma", 8, FontStyle.Bold)
        Dim f14B As New Font("Tahoma", 14, FontStyle.Bold)
        Dim f10B As New Font("Tahoma", 10, FontStyle.Bold)
        Dim Format As New StringFormat()
        Format.Alignment = StringAlignment.Center
        Format.LineAlignment = StringAlignment.Center
        ' Text too long for its rectangle is cut with an ellipsis, and DirectionRightToLeft lays
        ' out the Arabic labels.
        Format.Trimming = StringTrimming.EllipsisCharacter
        Format.FormatFlags = StringFormatFlags.DirectionRightToLeft

        Dim IsLogo As Boolean
        ' Whether a Logo.Png file exists next to the executable decides where printing starts: at
        ' y = 110 under a 135 by 100 logo, or at y = 10 without one.
        IsLogo = System.IO.File.Exists(Application.StartupPath & "\Logo.Png")
        If IsLogo = True Then
            ' The Using block releases the image file as soon as it has been drawn.
            Using LogoImg As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImg, 70, 5, 135, 100)
            End Using
            i = 110
        Else
            i = 10
        End If
        Format.Alignment = StringAlignment.Center
        ' The 14pt first header line prints only when no logo was drawn (i is still 10), so the
        ' logo takes its place.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), f14B, Brushes.Black, New RectangleF(5, i, 265, 20), Format)
            i = i + 20
        End If
        ' Each remaining header line takes 15 units and is skipped when empty, so missing lines
        ' leave no gap.
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), f8, Brushes.Black, New RectangleF(5, i, 265, 15), Format)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), f8, Brushes.Black, New RectangleF(5, i, 265, 15), Format)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), f8, Brushes.Black, New RectangleF(5, i, 265, 15), Format)
            i = i + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), f8, Brushes.Black, New RectangleF(5, i, 265, 15), Format)
            i = i + 15
        End If
        ' Prints the title, which reads "sales return invoice".
        e.Graphics.DrawString("فاتورة مرتجع مبيعات", f10B, Brushes.Black, New RectangleF(5, i, 265, 15), Format)
        i = i + 15
        Format.Alignment = StringAlignment.Far
        i = i + 10
        e.Graphics.DrawString("رقم : " & NumInv.Text, f14B, Brushes.Black, 30, i, Format)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))

        Format.Alignment = StringAlignment.Near
        ' The customer name gets a 30-unit-tall box just below the rule, and the cursor then moves
        ' 50 units past the rule's top.
        e.Graphics.DrawString("الزبون : " & SName.Text, f8B, Brushes.Black, New RectangleF(5, i + 20, 260, 30), Format)
        i = i + 50
        ' The text in Note takes priority as the address line. Only when it is empty is the
        ' customer's record read from ACC_A by SCode, with single quotes doubled for the SQL
        ' literal.
        gStr = Note.Text
        If gStr = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0)("Addr1").ToString
                ' Addr2, Addr3, Addr4 and Phone3 are each appended with " / " when text is already
                ' present, start the string when it is still empty, and are skipped when blank.
                ' For example, Addr1 empty, Addr2 "X" and Addr3 "Y" give "X / Y".
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr2").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr2").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr2").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr2").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr3").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                End If
                If gStr <> "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                ElseIf gStr = "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "" Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                End If
            End If
            ' Clearing the shared dataset keeps the next Read_To_DataSet call from seeing this
            ' customer row.
            DS.Clear()
        End If
        ' The address gets a 40-unit block and is left out entirely when nothing was found.
        If gStr <> "" Then
            Format.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, f8, Brushes.Black, New RectangleF(5, i, 265, 40), Format)
            i = i + 40
        End If
        ' Users_EmpChk(93) picks the table style: True draws a box around every cell, and False
        ' draws only full-width horizontal rules.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        End If
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, 20))
        End If
        Format.Alignment = StringAlignment.Center
        ' The columns run left to right as total (x 5, width 50), unit price (55, 45), quantity
        ' (100, 30) and item (130, 140), which adds up to the 265-unit width.
        e.Graphics.DrawString("إجمالي", f8B, Brushes.Black, New RectangleF(5, i, 50, 20), Format)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, 20))
        End If
        Format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", f8B, Brushes.Black, New RectangleF(55, i, 45, 20), Format)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, 20))
        End If
        Format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", f8B, Brushes.Black, New RectangleF(100, i, 30, 20), Format)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, 20))
        End If
        Format.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", f8B, Brushes.Black, New RectangleF(130, i, 140, 20), Format)
        i = i + 20
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        End If

        Dim Idx As Integer
        With DG
            ' Rows with an empty item code in column 2 print nothing and do not move the cursor,
            ' but with the rule style a rule is still drawn at the current position for every row.
            For Idx = 0 To .RowCount - 1
                If .Item(2, Idx).Value <> "" Then
                    ' The unit price comes from column 12. Column 10 is taken off as a percentage
                    ' when Users_Check(20) is set, and column 11 is added as a percentage when VAT
                    ' is shown per line. For example, 100 with 10 and 15 gives 100 - 10 = 90, then
                    ' 90 + 13.5 = 103.5. Without Users_Check(20) the same inputs give 115.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                        PageValue = Math.Round(Val(.Item(12, Idx).Value) + (Val(.Item(12, Idx).Value) * Val(.Item(11, Idx).Value) / 100), Users_Digits)
                    ElseIf Audit.Checked = True And MVAT <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                        PageValue = Math.Round(Val(.Item(12, Idx).Value) - (Val(.Item(12, Idx).Value) * Val(.Item(10, Idx).Value) / 100) + ((Val(.Item(12, Idx).Value) - (Val(.Item(12, Idx).Value) * Val(.Item(10, Idx).Value) / 100)) * Val(.Item(11, Idx).Value) / 100), Users_Digits)
                    Else
                        If Users_Check(20) = True Then
                            PageValue = Math.Round(Val(.Item(12, Idx).Value) - (Val(.Item(12, Idx).Value) * Val(.Item(10, Idx).Value) / 100), Users_Digits)
                        Else
                            PageValue = Math.Round(Val(.Item(12, Idx).Value), Users_Digits)
                        End If
                    End If
                    ' Under the same per-line VAT conditions the line total is column 13 plus the
                    ' tax in column 14, otherwise column 13 alone. SolRunTotal sums these printed
                    ' totals.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Then
                        TValue = Math.Round(Val(.Item(13, Idx).Value) + Val(.Item(14, Idx).Value), Users_Digits)
                    Else
                        TValue = Math.Round(Val(.Item(13, Idx).Value), Users_Digits)
                    End If
                    SolRunTotal = SolRunTotal + TValue
                    SolRun = SolRun + Val(.Item(14, Idx).Value)
                    ' Users_Check(27) selects a taller layout that adds the item's NameE from
                    ' Stock_A under its name. The cell height is 50, or 70 with a note in column
                    ' 15, and the cursor steps below (30, then 20 for a note, then 20) add up to
                    ' exactly that height.
                    If Users_Check(27) = True Then
                        If .Item(15, Idx).Value <> "" Then
                            RunDigits = 70
                        Else
                            RunDigits = 50
                        End If
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, RunDigits))
                        Format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(TValue, f8, Brushes.Black, New RectangleF(5, i, 50, RunDigits), Format)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, RunDigits))
                        Format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(PageValue, f8, Brushes.Black, New RectangleF(55, i, 45, RunDigits), Format)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, RunDigits))
                        Format.Alignment = StringAlignment.Center
                        ' Users_Check(11) decides whether the quantity cell shows column 8 or
                        ' column 9.
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, Idx).Value, f8B, Brushes.Black, New RectangleF(100, i, 30, RunDigits), Format)
                        Else
                            e.Graphics.DrawString(.Item(9, Idx).Value, f8B, Brushes.Black, New RectangleF(100, i, 30, RunDigits), Format)
                        End If
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, RunDigits))
                        Format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Idx).Value, f8, Brushes.Black, New RectangleF(130, i, 140, 30), Format)
                        ' This runs one Stock_A query per printed row, with the code quoted in the
                        ' same way as the customer lookup.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Idx).Value), "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            Format.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0)("NameE").ToString, f8, Brushes.Black, New RectangleF(130, i + 30, 140, 20), Format)
                        End If
                        DS.Clear()
                        i = i + 30
                        If .Item(15, Idx).Value <> "" Then
                            Format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Idx).Value, f8, Brushes.Black, New RectangleF(130, i + 20, 140, 20), Format)
                            i = i + 20
                        End If
                    Else
                        ' The compact layout is 30 units high, or 50 with a note. The note is
                        ' drawn 30 below the row's top, and the steps of 20, 10 and 20 keep the
                        ' cursor matched to the cell height.
                        If .Item(15, Idx).Value <> "" Then
                            RunDigits = 50
                        Else
                            RunDigits = 30
                        End If
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 50, RunDigits))
                        Format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(TValue, f8, Brushes.Black, New RectangleF(5, i, 50, RunDigits), Format)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, i, 45, RunDigits))
                        Format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(PageValue, f8, Brushes.Black, New RectangleF(55, i, 45, RunDigits), Format)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, i, 30, RunDigits))
                        Format.Alignment = StringAlignment.Center
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, Idx).Value, f8B, Brushes.Black, New RectangleF(100, i, 30, RunDigits), Format)
                        Else
                            e.Graphics.DrawString(.Item(9, Idx).Value, f8B, Brushes.Black, New RectangleF(100, i, 30, RunDigits), Format)
                        End If
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, i, 140, RunDigits))
                        Format.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, Idx).Value, f8, Brushes.Black, New RectangleF(130, i, 140, 30), Format)
                        If .Item(15, Idx).Value <> "" Then
                            Format.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, Idx).Value, f8, Brushes.Black, New RectangleF(130, i + 30, 140, 20), Format)
                            i = i + 20
                        End If
                        i = i + 10
                    End If
                    i = i + 20
                End If
                If Users_EmpChk(93) = False Then
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
                End If
            Next
        End With
        Format.Alignment = StringAlignment.Near
        ' Because And binds tighter than Or, the first label reads "including tax" when VAT was
        ' added per line (Audit, nonzero MVAT and Users_Check(5)) or when Audit is unchecked with
        ' nonzero MVAT. With any other nonzero MVAT it reads "without tax", and with zero MVAT it
        ' reads "total only".
        If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Or Audit.Checked = False And MVAT <> 0 Then
            e.Graphics.DrawString("المجموع شامل الضريبة", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
        ElseIf MVAT <> 0 Then
            e.Graphics.DrawString("المجموع بدون الضريبة", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
        ElseIf MVAT = 0 Then
            e.Graphics.DrawString("المجموع فقط", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
        End If
        ' Every amount in the totals block goes in the 60-wide value column at the left edge.
        e.Graphics.DrawString(Math.Round(SolRunTotal, Users_Digits), f8, Brushes.Black, New RectangleF(5, i, 60, 20), Format)
        ' A nonzero discount in SolH prints with a trailing minus sign, followed by the total
        ' after the discount.
        If Val(SolH.Text) <> 0 Then
            i = i + 20
            e.Graphics.DrawString("حسم ممنوح", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
            e.Graphics.DrawString(SolH.Text & "-", f8, Brushes.Black, New RectangleF(5, i, 60, 20), Format)
            i = i + 20
            SolRun = SolRunTotal - Val(SolH.Text)
            e.Graphics.DrawString("المجموع بعد الحسم", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
            e.Graphics.DrawString(Math.Round(SolRun, Users_Digits), f8, Brushes.Black, New RectangleF(5, i, 60, 20), Format)
        End If
        ' The second line shows the other side of the tax. If the first total included tax, the
        ' discount and MVAT are subtracted: 115 with a discount of 5 and VAT of 15 gives 95
        ' without tax. Otherwise MVAT is added.
        If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Or Audit.Checked = False And MVAT <> 0 Then
            i = i + 20
            SolRun = SolRunTotal - Val(SolH.Text) - MVAT
            e.Graphics.DrawString("المجموع بدون الضريبة", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
            e.Graphics.DrawString(Math.Round(SolRun, Users_Digits), f8, Brushes.Black, New RectangleF(5, i, 60, 20), Format)
        ElseIf MVAT <> 0 Then
            i = i + 20
            SolRun = SolRunTotal - Val(SolH.Text) + MVAT
            e.Graphics.DrawString("المجموع شامل الضريبة", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
            e.Graphics.DrawString(Math.Round(SolRun, Users_Digits), f8, Brushes.Black, New RectangleF(5, i, 60, 20), Format)
        End If
        ' The VAT label shows the Users_ACC_T_VAT rate in parentheses only when that rate is
        ' nonzero.
        If MVAT <> 0 Then
            i = i + 20
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("ضريبة القيمة المضافة", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
            Else
                e.Graphics.DrawString("ضريبة القيمة المضافة (" & Users_ACC_T_VAT & "%)", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
            End If
            e.Graphics.DrawString(MVAT, f8, Brushes.Black, New RectangleF(5, i, 60, 20), Format)
        End If
        ' Extra charges in SolOther print only when they are nonzero.
        If Val(SolOther.Text) <> 0 Then
            i = i + 20
            e.Graphics.DrawString("الإضافي", f8, Brushes.Black, New RectangleF(65, i, 205, 20), Format)
            e.Graphics.DrawString(SolOther.Text, f8, Brushes.Black, New RectangleF(5, i, 60, 20), Format)
        End If
        ' The final total is taken as displayed in SolNet rather than recomputed here, and it gets
        ' a 100-wide box. The received amount comes from tColor and the remainder from tMensure.
        e.Graphics.DrawString("المجموع النهائي", f10B, Brushes.Black, New RectangleF(65, i + 20, 205, 20), Format)
        e.Graphics.DrawString(SolNet.Text, f10B, Brushes.Black, New RectangleF(5, i + 20, 100, 20), Format)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 100, 20))
        e.Graphics.DrawString("المقبوض", f8B, Brushes.Black, New RectangleF(65, i + 40, 205, 20), Format)
        e.Graphics.DrawString(tColor, f8B, Brushes.Black, New RectangleF(5, i + 40, 60, 20), Format)
        e.Graphics.DrawString("الباقي", f8B, Brushes.Black, New RectangleF(65, i + 60, 205, 20), Format)
        e.Graphics.DrawString(tMensure, f8B, Brushes.Black, New RectangleF(5, i + 60, 60, 20), Format)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))

        Format.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            ' The print time from Now is stamped below the totals, followed by the salesman's name
            ' when one is set.
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, f8B, Brushes.Black, New RectangleF(5, i + 100, 265, 20), Format)

        ' Jumping 140 units clears the timestamp drawn at i + 100. Up to five non-empty footer
        ' lines follow, 15 units each.
        i = i + 140
        Format.Alignment = StringAlignment.Center
        For Idx = 0 To 4
            If Users_ACC_T_Users_Footer(Idx) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(Idx), f8, Brushes.Black, New RectangleF(5, i, 265, 15), Format)
                i = i + 15
            End If
        Next
        ' Grid rows that run past the bottom of the page are not carried over to another page.
        e.HasMorePages = False
        ' The fonts and the StringFormat are created on every page event, so they are released
        ' here at the end of the event.
        f8.Dispose()
        f8B.Dispose()
        f14B.Dispose()
        f10B.Dispose()
        Format.Dispose()
    End Sub

End Class
