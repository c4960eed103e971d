' Draws a one-page returned-sales receipt on a layout 265 units wide starting at x = 5, moving
' down the page with the LastL cursor. PrintPageHandler2 lays out the logo or title, the header
' lines, the invoice number and customer, an address line, one block per item from DG, the totals,
' payment and balance, and finally the date, salesman and footer lines. Item prices and the
' wording of the totals depend on Audit, MVAT and the Users_Check flags. The grand total, payment
' and balance are printed as given in SolNet, tColor and tMensure. DS is reused for the customer
' address lookup and for each item's stock name, and is cleared after each lookup.
Partial Public Class FrmSNE12
    Inherits Form
    ''' <summary>
    ''' LastL is the vertical position for the next block. It is reset near the top of every page,
    ''' and each block is placed relative to it and then advances it.
    ''' </summary>
    Dim LastL As Integer

    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim VP, TotalV As Double
        Dim Sum, ItemSum As Double
        Dim f8 As New Font("Tahoma", 8)
        Dim f8b As New Font("Tahoma", 8, FontStyle.Bold)
        Dim f14b As New Font("Tahoma", 14, FontStyle.Bold)
        Dim f10b As New Font("Tahoma", 10, FontStyle.Bold)
        Dim strFormat As New StringFormat
        Dim gap As Integer = 0
        Dim i As Integer
        Dim K As Integer
        Sum = 0
        ItemSum = 0
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        ' Text too long for its box is cut with an ellipsis instead of spilling into neighbouring
        ' cells.
        strFormat.Trimming = StringTrimming.EllipsisCharacter

        'Draw Logo ...................................................................................
        If System.IO.File.Exists(Application.StartupPath & "\Logo.Png") Then
            ' A Logo.Png next to the executable is drawn 135 by 100 near the top, and the Using
            ' block releases the file after drawing.
            Using LogoImg As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImg, 70, 5, 135, 100)
            End Using
            ' The content starts below the logo, which ends at y = 105.
            LastL = 110
        Else
            LastL = 10
        End If

        'Print(x) Header .............................................................................
        strFormat.Alignment = StringAlignment.Center
        ' Header(0) is printed as a large title only when no logo was drawn, which is detected by
        ' LastL still being 10. Headers 1 to 4 follow in small type, and a blank header takes no
        ' space.
        If Users_ACC_T_Users_Header(0) <> "" And LastL = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), f14b, Brushes.Black, New RectangleF(5, LastL, 265, 20), strFormat)
            LastL = LastL + 20
        End If

        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), f8, Brushes.Black, New RectangleF(5, LastL, 265, 15), strFormat)
            LastL = LastL + 15
        End If

        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), f8, Brushes.Black, New RectangleF(5, LastL, 265, 15), strFormat)
            LastL = LastL + 15
        End If

        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), f8, Brushes.Black, New RectangleF(5, LastL, 265, 15), strFormat)
            LastL = LastL + 15
        End If

        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), f8, Brushes.Black, New RectangleF(5, LastL, 265, 15), strFormat)
            LastL = LastL + 15
        End If

        e.Graphics.DrawString("Returned Sales Invoice", f10b, Brushes.Black, New RectangleF(5, LastL, 265, 15), strFormat)
        LastL = LastL + 15

        '.............................................................................................
        'Print(01) Invoice info
        strFormat.Alignment = StringAlignment.Near
        LastL = LastL + 10
        ' The number sits at x = 20. A rule and the customer name share the band 20 units lower,
        ' and the cursor moves 50 to clear both.
        e.Graphics.DrawString("No : " & NumInv.Text, f14b, Brushes.Black, 20, LastL, strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, LastL + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & SName.Text, f8b, Brushes.Black, New RectangleF(5, LastL + 20, 260, 30), strFormat)
        LastL = LastL + 50

        'Print Customer info........................................................................
        gStr = Note.Text
        ' A non-empty Note is printed as it stands. Otherwise the address is built from the ACC_A
        ' row whose Code matches SCode.
        If gStr = "" Then
            ' Single quotes in the code are doubled so the SQL literal stays intact.
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
                ' Addr1 to Addr4 and Phone3 are joined with " / ", and blanks are skipped. For
                ' example, an empty Addr1 with Addr2 "A" and Addr3 "B" gives "A / B".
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
            ' DS is emptied so the per-item Stock_A lookups below start clean.
            DS.Clear()
        End If
        If gStr <> "" Then
            strFormat.Alignment = StringAlignment.Center
            ' The address gets a centred block 40 units high whether it needs one line or two.
            e.Graphics.DrawString(gStr, f8, Brushes.Black, New RectangleF(5, LastL, 265, 40), strFormat)
            LastL = LastL + 40
        End If

        '.............................................................................................
        'Printing Descriptions and items ......................................................
        'Print(02) Items Box
        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, LastL, 265, 1))
        ' Users_EmpChk(93) chooses between boxed cells and plain horizontal rules between rows.
        ' The columns are Description 5–145, Qty 145–175, Price 175–220 and Amount 220–270.
        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, LastL, 140, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", f8b, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, LastL, 30, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", f8b, Brushes.Black, New RectangleF(145, LastL, 30, 20), strFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, LastL, 45, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", f8b, Brushes.Black, New RectangleF(175, LastL, 45, 20), strFormat)

        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, LastL, 50, 20))

        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", f8b, Brushes.Black, New RectangleF(220, LastL, 50, 20), strFormat)
        LastL = LastL + 20

        If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, LastL, 265, 1))

        'Print(03) Items 
        With DG

            'Filling the table with Items informations
            For i = 0 To .RowCount - 1

                ' Rows whose column 2 is empty or Nothing are skipped, but the rule below is still
                ' drawn for them.
                If .Item(2, i).Value <> "" Then


                    ' The shown unit price depends on the flags. With column 12 = 100, column 10 =
                    ' 10 and column 11 = 15, the branches give 115, then 90 + 13.5 = 103.5, then
                    ' 90, and otherwise 100, each rounded to Users_Digits.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                        'Formula in VAT Include in Price with Price After Discount ,and With Auditing 
                        VP = Math.Round(Val(.Item(12, i).Value) + Val(.Item(12, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                    ElseIf Audit.Checked = True And MVAT <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                        'Formula in VAT Exclude in Price with Price After Discount ,and With Auditing
                        VP = Math.Round((Val(.Item(12, i).Value) - (Val(.Item(12, i).Value) * Val(.Item(10, i).Value)) / 100) + ((Val(.Item(12, i).Value) - (Val(.Item(12, i).Value) * Val(.Item(10, i).Value)) / 100) * Val(.Item(11, i).Value)) / 100, Users_Digits)
                    ElseIf Users_Check(20) = True Then
                        'Formula in VAT Exclude in Price with Price After Discount ,and Without Auditing 
                        VP = Math.Round((Val(.Item(12, i).Value) - (Val(.Item(12, i).Value) * Val(.Item(10, i).Value)) / 100), Users_Digits)
                    Else
                        'Formula in VAT Include in Price with Price After Discount ,and Without Auditing 
                        VP = Math.Round(Val(.Item(12, i).Value), Users_Digits)
                    End If


                    ' Under the same audit and VAT conditions the amount adds column 14 to the
                    ' column 13 total. Otherwise only column 13 is shown.
                    If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Then
                        'Formula in Total (Cost * Qty) include Tax
                        TotalV = Math.Round(Val(.Item(13, i).Value) + Val(.Item(14, i).Value), Users_Digits)
                    Else
                        'Formula in Total (Cost * Qty) Without Tax
                        TotalV = Math.Round(Val(.Item(13, i).Value), Users_Digits)
                    End If

                    ' Sum collects the displayed amounts and becomes the first line of the totals
                    ' block.
                    Sum += TotalV
                    ItemSum += Val(.Item(14, i).Value)

                    ' Users_Check(27) selects the long layout, which adds the stock name beneath
                    ' the description.
                    If Users_Check(27) = True Then

                        'Discription of Item
                        If .Item(15, i).Value <> "" Then gap = 70 Else gap = 50
                        ' gap is the height of the row's boxes: 50, or 70 when column 15 has a
                        ' comment. This matches the 30 + 20, or 30 + 20 + 20, that the cursor
                        ' advances for the row, so consecutive boxes meet.
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, LastL, 140, gap))
                        strFormat.Alignment = StringAlignment.Near
                        ' The description always gets a 30-unit band, leaving the space below for
                        ' the stock name.
                        e.Graphics.DrawString(.Item(3, i).Value, f8, Brushes.Black, New RectangleF(5, LastL, 140, 30), strFormat)

                        'Quantity of Items
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, LastL, 30, gap))
                        strFormat.Alignment = StringAlignment.Center
                        ' The quantity comes from column 8 or column 9, following the same
                        ' Users_Check(11) layout the toolbar handlers use.
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, i).Value, f8b, Brushes.Black, New RectangleF(145, LastL, 30, gap), strFormat)
                        Else
                            e.Graphics.DrawString(.Item(9, i).Value, f8b, Brushes.Black, New RectangleF(145, LastL, 30, gap), strFormat)
                        End If

                        'Cost Price per one
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, LastL, 45, gap))
                        strFormat.Alignment = StringAlignment.Far
                        ' Values are rounded to Users_Digits but always printed with two decimals.
                        e.Graphics.DrawString(Format(VP, "0.00"), f8, Brushes.Black, New RectangleF(175, LastL, 45, gap), strFormat)

                        'Total Cost Price after Discount
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, LastL, 50, gap))
                        strFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(TotalV, "0.00"), f8, Brushes.Black, New RectangleF(220, LastL, 50, gap), strFormat)

                        'Write name of the Stock
                        MdlConnection.Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, i).Value), "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            strFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, f8, Brushes.Black, New RectangleF(5, LastL + 30, 140, 20), strFormat)
                        End If
                        DS.Clear()
                        LastL = LastL + 30

                        'poter item LineComment
                        If .Item(15, i).Value <> "" Then
                            ' The line comment sits below the stock-name band.
                            strFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i).Value, f8, Brushes.Black, New RectangleF(5, LastL + 20, 140, 20), strFormat)
                            LastL = LastL + 20
                        End If


                    Else
                        'print this section if user want to print the short invoice version

                        If .Item(15, i).Value <> "" Then gap = 50 Else gap = 30
                        ' In the short layout the row is 30 high, or 50 with a comment. The
                        ' comment adds 20, this branch adds 10, and the shared step below adds 20.
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, LastL, 140, gap))
                        strFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i).Value, f8, Brushes.Black, New RectangleF(5, LastL, 140, 30), strFormat)

                        'Quantity of Items
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, LastL, 30, gap))
                        strFormat.Alignment = StringAlignment.Center
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, i).Value, f8b, Brushes.Black, New RectangleF(145, LastL, 30, gap), strFormat)
                        Else
                            e.Graphics.DrawString(.Item(9, i).Value, f8b, Brushes.Black, New RectangleF(145, LastL, 30, gap), strFormat)
                        End If

                        'Cost Price per one
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, LastL, 45, gap))
                        strFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(VP, "0.00"), f8, Brushes.Black, New RectangleF(175, LastL, 45, gap), strFormat)

                        'Total Cost Price after Discount
                        If Users_EmpChk(93) = True Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, LastL, 50, gap))
                        strFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(TotalV, "0.00"), f8, Brushes.Black, New RectangleF(220, LastL, 50, gap), strFormat)

                        'poter item LineComment
                        If .Item(15, i).Value <> "" Then
                            strFormat.Alignment = StringAlignment.Near
                            ' The comment is drawn directly under the description band, before
                            ' LastL moves.
                            e.Graphics.DrawString(.Item(15, i).Value, f8, Brushes.Black, New RectangleF(5, LastL + 30, 140, 20), strFormat)
                            LastL = LastL + 20
                        End If
                        LastL = LastL + 10

                    End If


                    LastL = LastL + 20

                End If 'EndIf (If .Item(2, i).Value <> "" Then)

                ' Without boxes, each grid row ends with a full-width rule.
                If Users_EmpChk(93) = False Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, LastL, 265, 1))

            Next 'End for loop "For i = 0 To .RowCount - 1"

        End With 'End With Command "With DG"

        'Print(03-A) Totale invoice
        strFormat.Alignment = StringAlignment.Near

        ' And binds tighter than Or, so this means: audited with VAT and Users_Check(5), or not
        ' audited with VAT. In that case Sum is labelled as including VAT. Any other case with VAT
        ' labels it as excluding VAT, and with no VAT it is a plain subtotal.
        If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Or Audit.Checked = False And MVAT <> 0 Then
            e.Graphics.DrawString("Total Including VAT", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)
        ElseIf MVAT <> 0 Then
            e.Graphics.DrawString("Total Without VAT", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)
        ElseIf MVAT = 0 Then
            e.Graphics.DrawString("Sub Total", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)
        End If

        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Sum, "0.00"), f8, Brushes.Black, New RectangleF(145, LastL, 125, 20), strFormat)

        ' A nonzero SolH adds a discount line with a trailing minus, followed by the reduced
        ' total. For example, Sum 230 and SolH 30 print 30.00- and then 200.00.
        If Val(SolH.Text) <> 0 Then
            LastL = LastL + 20
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)

            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolH.Text), "0.00") & "-", f8, Brushes.Black, New RectangleF(145, LastL, 125, 20), strFormat)
            LastL = LastL + 20

            ItemSum = Sum - Val(SolH.Text)
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total After Discount", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)

            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(ItemSum, "0.00"), f8, Brushes.Black, New RectangleF(145, LastL, 125, 20), strFormat)
        End If

        ' The second total shows the other side of VAT. In the inclusive case it is Sum − SolH −
        ' MVAT, for example 230 − 30 − 26 = 174. Otherwise it is Sum − SolH + MVAT.
        If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Or Audit.Checked = False And MVAT <> 0 Then
            LastL = LastL + 20
            ItemSum = Sum - Val(SolH.Text) - MVAT
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total Without VAT", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)

            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(ItemSum, "0.00"), f8, Brushes.Black, New RectangleF(145, LastL, 125, 20), strFormat)

        ElseIf MVAT <> 0 Then
            LastL = LastL + 20
            ItemSum = Sum - Val(SolH.Text) + MVAT
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total Including VAT", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)

            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(ItemSum, "0.00"), f8, Brushes.Black, New RectangleF(145, LastL, 125, 20), strFormat)
        End If

        If MVAT <> 0 Then
            LastL = LastL + 20
            strFormat.Alignment = StringAlignment.Near
            ' The rate appears in the label only when Users_ACC_T_VAT is nonzero, for example "VAT
            ' (15%)".
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("VAT", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)
            Else
                e.Graphics.DrawString("VAT (" & Users_ACC_T_VAT & "%)", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)
            End If

            gStr = Format(MVAT, "0.00")
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(gStr, f8, Brushes.Black, New RectangleF(145, LastL, 125, 20), strFormat)
        End If

        ' An Extra line appears only for a nonzero SolOther.
        If Val(SolOther.Text) <> 0 Then
            LastL = LastL + 20
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Extra", f8, Brushes.Black, New RectangleF(5, LastL, 140, 20), strFormat)

            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), f8, Brushes.Black, New RectangleF(145, LastL, 125, 20), strFormat)
        End If

        strFormat.Alignment = StringAlignment.Near
        ' The grand total is taken from SolNet, not Sum. It and the next two rows sit at offsets
        ' 20, 40 and 60 below LastL, which does not move until the footer.
        e.Graphics.DrawString("Total Amount", f10b, Brushes.Black, New RectangleF(5, LastL + 20, 140, 20), strFormat)

        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), f10b, Brushes.Black, New RectangleF(145, LastL + 20, 125, 20), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, LastL + 20, 125, 20))

        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Payment", f8b, Brushes.Black, New RectangleF(5, LastL + 40, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        ' Payment and balance come from the shared tColor and tMensure values, converted through
        ' Val.
        e.Graphics.DrawString(Format(Val(tColor), "0.00"), f8b, Brushes.Black, New RectangleF(145, LastL + 40, 125, 20), strFormat)

        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Balance", f8b, Brushes.Black, New RectangleF(5, LastL + 60, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(tMensure), "0.00"), f8b, Brushes.Black, New RectangleF(145, LastL + 60, 125, 20), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, LastL + 80, 265, 1))

        'Print(05) Footer
        strFormat.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            ' The time stamp is followed by the salesman name when one is filled in.
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, f8b, Brushes.Black, New RectangleF(5, LastL + 100, 265, 20), strFormat)
        ' The cursor jumps 140 to clear the totals rows and the time stamp before the footer
        ' lines.
        LastL = LastL + 140

        strFormat.Alignment = StringAlignment.Center
        ' Up to five footer lines follow, and each blank one takes no space.
        For K = 0 To 4
            If Users_ACC_T_Users_Footer(K) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(K), f8, Brushes.Black, New RectangleF(5, LastL, 265, 15), strFormat)
                LastL = LastL + 15
            End If
        Next K

        ' The whole receipt is drawn on this single page. The fonts and the string format are then
        ' released.
        e.HasMorePages = False
        f8.Dispose()
        f8b.Dispose()
        f14b.Dispose()
        f10b.Dispose()
        strFormat.Dispose()
    End Sub
End Class
