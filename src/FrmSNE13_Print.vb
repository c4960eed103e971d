' Draws a one-page delivery note about 265 units wide. The page holds an optional logo, the
' configured header lines, the number and customer, and an address taken from the Note box or
' looked up from ACC_A. Below that come one table row for each filled grid line, the totals,
' payment and balance, a timestamp and the footer lines. Each step draws at the form field i and
' then advances it by the height it used, so later blocks land below earlier ones. Database
' lookups go through the shared DS, which is cleared after each read.
Imports SALES.MdlConnection
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports System.Drawing.Printing
Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Renders one page from the current form values. Layout is fixed: x runs from 5 to 270, and
    ''' every vertical offset is relative to the form field i.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As Printing.PrintPageEventArgs)
        Dim P As Double
        Dim D As Double
        Dim amount As Double = 0
        Dim Yc As Integer = 0
        Dim amount4 As Double = 0
        Dim bodyFont As Font = New Font("Tahoma", 8)
        Dim bodyFont2 As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim HeaderFont2 As Font = New Font("Tahoma", 14, FontStyle.Bold)
        Dim HeaderFont As Font = New Font("Tahoma", 10, FontStyle.Bold)
        ' One StringFormat is reused for all text. Its Alignment persists between draws, so it is
        ' reset before almost every DrawString. Centered line alignment and ellipsis trimming
        ' apply throughout.
        Dim DescStrFormat As New StringFormat()
        DescStrFormat.Alignment = StringAlignment.Center
        DescStrFormat.LineAlignment = StringAlignment.Center
        DescStrFormat.Trimming = StringTrimming.EllipsisCharacter

        ' When Logo.Png sits in the startup folder, it is drawn 135×100 at (70,5) and text starts
        ' at 110, below it. Otherwise text starts at 10. The Using block disposes the image so the
        ' file is not left open.
        Dim Chk As Boolean = System.IO.File.Exists(Application.StartupPath & "\Logo.Png")
        If Chk = True Then
            Using LogoImage As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImage, 70, 5, 135, 100)
            End Using
            i = 110
        Else
            i = 10
        End If

        'Find Header
        DescStrFormat.Alignment = StringAlignment.Center
        ' The large first header line prints only when there is no logo (i is still 10), so the
        ' logo takes its place. With a logo, i is 110 and Header(0) is skipped.
        If Users_ACC_T_Users_Header(0) <> "" And i = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), HeaderFont2, Brushes.Black, New RectangleF(5, i, 265, 20), DescStrFormat)
            i += 20
        End If
        'Find Header
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), bodyFont, Brushes.Black, New RectangleF(5, i, 265, 15), DescStrFormat)
            i += 15
        End If
        'Find Header
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), bodyFont, Brushes.Black, New RectangleF(5, i, 265, 15), DescStrFormat)
            i += 15
        End If
        'Find Header
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), bodyFont, Brushes.Black, New RectangleF(5, i, 265, 15), DescStrFormat)
            i += 15
        End If
        'Find Header
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), bodyFont, Brushes.Black, New RectangleF(5, i, 265, 15), DescStrFormat)
            i += 15
        End If
        e.Graphics.DrawString("Delivery Note", HeaderFont, Brushes.Black, New RectangleF(5, i, 265, 15), DescStrFormat)
        i += 15


        DescStrFormat.Alignment = StringAlignment.Near

        i += 10
        ' The number is drawn at a point rather than in a box. The next line draws a 1-unit-high
        ' rectangle that acts as a rule at i+20, and the customer name goes in a 30-high box under
        ' it. Adding 50 covers both.
        e.Graphics.DrawString("No : " & NumInv.Text, HeaderFont2, Brushes.Black, 20, i, DescStrFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & SName.Text, bodyFont2, Brushes.Black, New RectangleF(5, i + 20, 260, 30), DescStrFormat)
        i += 50

        ' Text in the Note box takes priority. Only when it is empty is the customer's account row
        ' looked up by SCode. Single quotes are doubled so they stay inside the SQL literal.
        gStr = Note.Text
        If gStr = "" Then
            'Find Header
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then

                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
                ' Each address or phone field is added with " / " only when both the text built so
                ' far and the field are non-empty. If the built text is still empty, the field
                ' becomes it. Example: Addr1 "", Addr2 "A", Addr3 "", Addr4 "B" gives "A / B".
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString <> "" Then gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString Else If gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString <> "" Then gStr = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString <> "" Then gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString Else If gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString <> "" Then gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString Else If gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString <> "" Then gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                If gStr <> "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString Else If gStr = "" And DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString <> "" Then gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
            End If
            DS.Clear()
        End If
        ' The address, or the note, gets a centered 40-high box that may wrap onto two lines.
        ' Nothing is drawn when no text was found.
        If gStr <> "" Then
            DescStrFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, bodyFont, Brushes.Black, New RectangleF(5, i, 265, 40), DescStrFormat)
            i += 40
        End If


        'Draw Header
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, 20))
        DescStrFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", bodyFont2, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, 20))
        DescStrFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", bodyFont2, Brushes.Black, New RectangleF(145, i, 30, 20), DescStrFormat)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, 20))
        DescStrFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", bodyFont2, Brushes.Black, New RectangleF(175, i, 45, 20), DescStrFormat)
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        DescStrFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", bodyFont2, Brushes.Black, New RectangleF(220, i, 50, 20), DescStrFormat)
        i += 20
        'Draw Header

        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG
            ' Rows whose column 2 is empty or Nothing are skipped, since Nothing compares equal to
            ' "". The rule at the end of the loop is still drawn for them at the same i, on top of
            ' the previous rule.
            For RowIndex As Integer = 0 To .RowCount - 1
                If .Item(2, RowIndex).Value <> "" Then
                    ' Unit price P comes from column 12, rounded to Users_Digits places, in one of
                    ' four ways. With Audit checked, nonzero MVAT and Users_Check(5), column 11's
                    ' percent is added. Example: 100 with 5 gives 105. If Users_Check(20) is also
                    ' set, column 10's percent is taken off first: 100, 10 and 5 give 90 + 4.5 =
                    ' 94.5. Users_Check(20) alone gives 90. Otherwise P is 100.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                        P = Math.Round(Val(.Item(12, RowIndex).Value) + Val(.Item(12, RowIndex).Value) * Val(.Item(11, RowIndex).Value) / 100, Users_Digits)
                    Else : If Audit.Checked = True And MVAT <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                            P = Math.Round(Val(.Item(12, RowIndex).Value) - Val(.Item(12, RowIndex).Value) * Val(.Item(10, RowIndex).Value) / 100 + (Val(.Item(12, RowIndex).Value) - Val(.Item(12, RowIndex).Value) * Val(.Item(10, RowIndex).Value) / 100) * Val(.Item(11, RowIndex).Value) / 100, Users_Digits)
                        Else : If Users_Check(20) = True Then
                                P = Math.Round(Val(.Item(12, RowIndex).Value) - Val(.Item(12, RowIndex).Value) * Val(.Item(10, RowIndex).Value) / 100, Users_Digits)
                            Else
                                P = Math.Round(Val(.Item(12, RowIndex).Value), Users_Digits)
                            End If
                        End If
                    End If
                    ' The line amount D is column 13. Column 14 is added under the same audit, VAT
                    ' and Users_Check(5) condition used for P. D feeds the running total printed
                    ' in the footer.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Then
                        D = Math.Round(Val(.Item(13, RowIndex).Value) + Val(.Item(14, RowIndex).Value), Users_Digits)
                    Else : D = Math.Round(Val(.Item(13, RowIndex).Value), Users_Digits)
                    End If
                    'Sub Total
                    amount += D
                    amount4 += Val(.Item(14, RowIndex).Value)

                    ' Users_Check(27) selects a two-line item layout: the description, then the
                    ' English name from Stock_A beneath it. Cell height Yc is 50, or 70 with extra
                    ' text. The row then advances 30, plus 20 for extra text, plus the 20 after
                    ' the branch, which also totals 50 or 70.
                    If Users_Check(27) = True Then
                        If .Item(15, RowIndex).Value <> "" Then Yc = 70 Else Yc = 50
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, Yc))
                        DescStrFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, RowIndex).Value, bodyFont, Brushes.Black, New RectangleF(5, i, 140, 30), DescStrFormat)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, Yc))
                        DescStrFormat.Alignment = StringAlignment.Center
                        ' Users_Check(11) chooses whether column 8 or column 9 is printed as the
                        ' quantity.
                        If Users_Check(11) = True Then 'Qty2
                            e.Graphics.DrawString(.Item(8, RowIndex).Value, bodyFont2, Brushes.Black, New RectangleF(145, i, 30, Yc), DescStrFormat)
                        Else
                            e.Graphics.DrawString(.Item(9, RowIndex).Value, bodyFont2, Brushes.Black, New RectangleF(145, i, 30, Yc), DescStrFormat)
                        End If
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, Yc))
                        DescStrFormat.Alignment = StringAlignment.Far
                        ' "0.00" always shows two decimals, whatever Users_Digits is. A P rounded
                        ' to 94.567 prints as 94.57.
                        e.Graphics.DrawString(Format(P, "0.00"), bodyFont, Brushes.Black, New RectangleF(175, i, 45, Yc), DescStrFormat)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, Yc))
                        DescStrFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(D, "0.00"), bodyFont, Brushes.Black, New RectangleF(220, i, 50, Yc), DescStrFormat)
                        'Draw Cell

                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, RowIndex).Value.ToString, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            DescStrFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, bodyFont, Brushes.Black, New RectangleF(5, i + 30, 140, 20), DescStrFormat)
                        End If

                        DS.Clear()
                        i += 30

                        ' By this point i has already moved 30, so the extra text lands at the
                        ' row's start + 50, below the English name.
                        If .Item(15, RowIndex).Value <> "" Then 'Extra Desc
                            DescStrFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, RowIndex).Value, bodyFont, Brushes.Black, New RectangleF(5, i + 20, 140, 20), DescStrFormat)
                            i += 20
                        End If

                    Else
                        ' Single-line layout: Yc is 30, or 50 with extra text. The advances (20
                        ' for extra text, then 10, then 20) total the same 30 or 50.
                        If .Item(15, RowIndex).Value <> "" Then Yc = 50 Else Yc = 30
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, Yc))
                        DescStrFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, RowIndex).Value, bodyFont, Brushes.Black, New RectangleF(5, i, 140, 30), DescStrFormat)


                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, Yc))
                        DescStrFormat.Alignment = StringAlignment.Center
                        If Users_Check(11) = True Then 'Qty2
                            e.Graphics.DrawString(.Item(8, RowIndex).Value, bodyFont2, Brushes.Black, New RectangleF(145, i, 30, Yc), DescStrFormat)
                        Else
                            e.Graphics.DrawString(.Item(9, RowIndex).Value, bodyFont2, Brushes.Black, New RectangleF(145, i, 30, Yc), DescStrFormat)
                        End If
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, Yc))
                        DescStrFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(P, "0.00"), bodyFont, Brushes.Black, New RectangleF(175, i, 45, Yc), DescStrFormat)
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, Yc))
                        DescStrFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(D, "0.00"), bodyFont, Brushes.Black, New RectangleF(220, i, 50, Yc), DescStrFormat)
                        'Draw Cell

                        If .Item(15, RowIndex).Value <> "" Then 'Extra Desc
                            DescStrFormat.Alignment = StringAlignment.Near
                            ' The extra text from column 15 sits at i+30, just under the
                            ' description box, before i is moved.
                            e.Graphics.DrawString(.Item(15, RowIndex).Value, bodyFont, Brushes.Black, New RectangleF(5, i + 30, 140, 20), DescStrFormat)
                            i += 20
                        End If
                        i += 10

                    End If
                    i += 20
                End If
                ' In the ruled style, this draws the separator under each row.
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With
        'Find Footer
        DescStrFormat.Alignment = StringAlignment.Near
        ' The label for the summed line amounts depends on the prices. When VAT is inside them
        ' (Audit checked with Users_Check(5), or Audit unchecked) and MVAT is nonzero, it reads
        ' "Including VAT". Any other nonzero MVAT gives "Without VAT", and zero MVAT gives "Sub
        ' Total".
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And MVAT <> 0) Then
            e.Graphics.DrawString("Total Including VAT", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
        Else
            If MVAT <> 0 Then
                e.Graphics.DrawString("Total Without VAT", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
            Else
                If MVAT = 0 Then
                    e.Graphics.DrawString("Sub Total", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
                End If
            End If
        End If
        DescStrFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(amount, "0.00"), bodyFont, Brushes.Black, New RectangleF(145, i, 125, 20), DescStrFormat)
        ' A nonzero SolH prints a discount line and the total after it. Example: amount 200 and
        ' SolH 15 print 15.00- and then 185.00.
        If Val(SolH.Text) <> 0 Then
            i += 20 'Discount
            DescStrFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
            DescStrFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolH.Text), "0.00") & "-", bodyFont, Brushes.Black, New RectangleF(145, i, 125, 20), DescStrFormat)


            i += 20
            amount4 = amount - Val(SolH.Text)

            DescStrFormat.Alignment = StringAlignment.Near 'Total After Discount
            e.Graphics.DrawString("Total After Discount", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
            DescStrFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(amount4, "0.00"), bodyFont, Brushes.Black, New RectangleF(145, i, 125, 20), DescStrFormat)
        End If
        ' Uses the same condition as the first label, so the second total shows the opposite
        ' basis. Inclusive: amount minus discount minus MVAT. Otherwise: plus MVAT. Example:
        ' amount 200, SolH 0 and MVAT 30 print 170.00 or 230.00.
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And MVAT <> 0) Then
            i += 20
            amount4 = amount - Val(SolH.Text) - MVAT
            DescStrFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total Without VAT", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
            DescStrFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(amount4, "0.00"), bodyFont, Brushes.Black, New RectangleF(145, i, 125, 20), DescStrFormat)

        Else
            If MVAT <> 0 Then
                i += 20 : amount4 = amount - Val(SolH.Text) + MVAT
                DescStrFormat.Alignment = StringAlignment.Near
                e.Graphics.DrawString("Total Including VAT", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
                DescStrFormat.Alignment = StringAlignment.Far
                e.Graphics.DrawString(Format(amount4, "0.00"), bodyFont, Brushes.Black, New RectangleF(145, i, 125, 20), DescStrFormat)
            End If
        End If
        ' The VAT line appears only when MVAT is nonzero. The rate goes into the label when
        ' Users_ACC_T_VAT is set, as in "VAT (15%)".
        If MVAT <> 0 Then
            i += 20 'VAT
            DescStrFormat.Alignment = StringAlignment.Near
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("VAT", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
            Else
                e.Graphics.DrawString("VAT (" & Users_ACC_T_VAT & "%)", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
            End If
            gStr = Format(MVAT, "0.00")
            DescStrFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(gStr, bodyFont, Brushes.Black, New RectangleF(145, i, 125, 20), DescStrFormat)
        End If

        ' Extra charges from SolOther are printed as entered. They do not take part in the totals
        ' computed above.
        If Val(SolOther.Text) <> 0 Then 'Extra
            i += 20
            DescStrFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Extra", bodyFont, Brushes.Black, New RectangleF(5, i, 140, 20), DescStrFormat)
            DescStrFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), bodyFont, Brushes.Black, New RectangleF(145, i, 125, 20), DescStrFormat)
        End If

        DescStrFormat.Alignment = StringAlignment.Near
        ' The grand total is read from SolNet, not from the sums above, so it shows what the form
        ' already holds. It sits at i+20 without moving i, and so do the Payment and Balance lines
        ' at +40 and +60.
        e.Graphics.DrawString("Total Amount", HeaderFont, Brushes.Black, New RectangleF(5, i + 20, 140, 20), DescStrFormat)
        DescStrFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), HeaderFont, Brushes.Black, New RectangleF(145, i + 20, 125, 20), DescStrFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i + 20, 125, 20))

        DescStrFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Payment", bodyFont2, Brushes.Black, New RectangleF(5, i + 40, 140, 20), DescStrFormat)
        DescStrFormat.Alignment = StringAlignment.Far
        ' Payment and balance come from tColor and tMensure through Val. Text that does not begin
        ' with a number prints as 0.00.
        e.Graphics.DrawString(Format(Val(tColor), "0.00"), bodyFont2, Brushes.Black, New RectangleF(145, i + 40, 125, 20), DescStrFormat)

        DescStrFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Balance", bodyFont2, Brushes.Black, New RectangleF(5, i + 60, 140, 20), DescStrFormat)
        DescStrFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(tMensure), "0.00"), bodyFont2, Brushes.Black, New RectangleF(145, i + 60, 125, 20), DescStrFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))


        DescStrFormat.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            ' The timestamp is the moment of printing. The salesman's name is appended only when
            ' one is entered.
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If

        e.Graphics.DrawString(gStr, bodyFont2, Brushes.Black, New RectangleF(5, i + 100, 265, 20), DescStrFormat)
        ' Moves past the summary block, whose last line was drawn at i+100 with a height of 20.
        i += 140

        'Find Footer
        DescStrFormat.Alignment = StringAlignment.Center
        ' Up to five footer lines, 15 units each, with empty entries skipped.
        For FooterIndex As Integer = 0 To 4
            If Users_ACC_T_Users_Footer(FooterIndex) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(FooterIndex), bodyFont, Brushes.Black, New RectangleF(5, i, 265, 15), DescStrFormat)
                i += 15
            End If
        Next

        ' Everything is drawn on this single page. Rows that run past its bottom edge are not
        ' carried onto another page.
        e.HasMorePages = False
    End Sub
End Class
