' Draws a narrow return receipt, about 265 units wide, from one PrintPage handler, with Y as the
' running vertical position that each block reads and advances. Working down the page, it prints
' an optional logo and header lines, the number and customer, an address, one table row per filled
' grid row, a totals block taken from the form's text boxes, a timestamp and footer lines. The
' customer address and the English item names come from ACC_A and Stock_A through DS, which is
' cleared after each lookup. The whole receipt is drawn as a single page.
Imports ADODB
Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Y is restarted at 110 or 10 on every call, so each print begins at the top.
    ''' </summary>
    Dim Y As Integer

    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim TotalAll As Double = 0
        Dim Total1 As Double
        Dim Total2 As Double
        Dim lines As Integer = 0
        Dim VatTotal As Double = 0
        Dim FontEng As System.Drawing.Font
        Dim FontEng1 As System.Drawing.Font
        Dim FontEngHead As System.Drawing.Font
        Dim FontH As System.Drawing.Font
        FontEng = New Font("Tahoma", 8)
        FontEng1 = New Font("Tahoma", 8, FontStyle.Bold)
        FontEngHead = New Font("Tahoma", 14, FontStyle.Bold)
        FontH = New Font("Tahoma", 10, FontStyle.Bold)
        ' One StringFormat serves all text, so Alignment is set again before each draw;
        ' LineAlignment stays Center, and text too long for its box is cut with an ellipsis.
        Dim strFormat As New StringFormat()
        strFormat.Alignment = StringAlignment.Center
        strFormat.LineAlignment = StringAlignment.Center
        strFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim FileExists As Boolean
        ' A Logo.Png in the program folder is drawn at the top and pushes the text down to 110;
        ' Using disposes the image, releasing the file after drawing.
        FileExists = System.IO.File.Exists(Application.StartupPath & "\Logo.Png")
        If FileExists = True Then
            Using LogoImg As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImg, 70, 5, 135, 100)
            End Using
            Y = 110
        Else
            Y = 10
        End If
        strFormat.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And Y = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontEngHead, Brushes.Black, New RectangleF(5, Y, 265, 20), strFormat)
            Y += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), FontEng, Brushes.Black, New RectangleF(5, Y, 265, 15), strFormat)
            Y += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FontEng, Brushes.Black, New RectangleF(5, Y, 265, 15), strFormat)
            Y += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), FontEng, Brushes.Black, New RectangleF(5, Y, 265, 15), strFormat)
            Y += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), FontEng, Brushes.Black, New RectangleF(5, Y, 265, 15), strFormat)
            Y += 15
        End If
        e.Graphics.DrawString("Return List", FontH, Brushes.Black, New RectangleF(5, Y, 265, 15), strFormat)
        Y += 15
        strFormat.Alignment = StringAlignment.Near
        Y += 10
        e.Graphics.DrawString("No : " & NumInv.Text, FontEngHead, Brushes.Black, 20, Y, strFormat)
        ' A rectangle 1 unit high serves as a horizontal rule here and below.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & SName.Text, FontEng1, Brushes.Black, New RectangleF(5, Y + 20, 260, 30), strFormat)
        Y += 50
        ' Note.Text takes precedence over the stored address; only a blank note leads to the ACC_A
        ' lookup by SCode.
        gStr = Note.Text
        If gStr = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
                ' Addr1 to Addr4 and Phone3 are joined with " / ", skipping blanks: Addr1 empty,
                ' Addr2 "A", Addr3 "B" gives "A / B".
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
            DS.Clear()
        End If
        If gStr <> "" Then
            strFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, FontEng, Brushes.Black, New RectangleF(5, Y, 265, 40), strFormat)
            Y += 40
        End If
        ' Users_EmpChk(93) picks the table style: when it is set, every cell is boxed; when it is
        ' clear, only horizontal rules are drawn. The columns run Description 5–145, Qty 145–175,
        ' Price 175–220, Amount 220–270.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 265, 1))
        End If
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 140, 20))
        End If
        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", FontEng1, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, Y, 30, 20))
        End If
        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", FontEng1, Brushes.Black, New RectangleF(145, Y, 30, 20), strFormat)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, Y, 45, 20))
        End If
        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", FontEng1, Brushes.Black, New RectangleF(175, Y, 45, 20), strFormat)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, Y, 50, 20))
        End If
        strFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", FontEng1, Brushes.Black, New RectangleF(220, Y, 50, 20), strFormat)
        Y += 20
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 265, 1))
        End If

        Dim DGD As DataGridView
        DGD = DG
        For S As Integer = 0 To DGD.RowCount - 1
            ' A row with a blank column 2 prints nothing and adds no height.
            If DGD(2, S).Value <> "" Then
                Dim T1 As Double

                ' T1 is the Price column, taken from column 12. With Audit checked, MVAT non-zero
                ' and Users_Check(5) set, it includes the column 11 tax, applied after the column
                ' 10 discount when Users_Check(20) is set; otherwise it is the discounted or plain
                ' price. Price 100, discount 10, tax 14 give 114, 102.6, 90 or 100.
                If Audit.Checked = True And MVAT <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                    T1 = Math.Round(Val(DGD(12, S).Value) + Val(DGD(12, S).Value) * Val(DGD(11, S).Value) / 100, Users_Digits)
                ElseIf Audit.Checked = True And MVAT <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                    T1 = Math.Round(Val(DGD(12, S).Value) - Val(DGD(12, S).Value) * Val(DGD(10, S).Value) / 100 + (Val(DGD(12, S).Value) - Val(DGD(12, S).Value) * Val(DGD(10, S).Value) / 100) * Val(DGD(11, S).Value) / 100, Users_Digits)
                ElseIf Users_Check(20) = True Then
                    T1 = Math.Round(Val(DGD(12, S).Value) - Val(DGD(12, S).Value) * Val(DGD(10, S).Value) / 100, Users_Digits)
                Else
                    T1 = Math.Round(Val(DGD(12, S).Value), Users_Digits)
                End If

                ' Total1, the Amount column, is column 13 plus its tax in column 14 under the same
                ' Audit, MVAT and Users_Check(5) condition, else column 13 alone; TotalAll sums it
                ' for the totals block.
                If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Then
                    Total1 = (Math.Round(Val(DGD(13, S).Value) + Val(DGD(14, S).Value), Users_Digits))
                Else

                    Total1 = (Math.Round(Val(DGD(13, S).Value), Users_Digits))
                End If
                TotalAll += Total1

                VatTotal += Val(DGD(14, S).Value)
                ' Users_Check(27) gives a taller row that also prints the item's NameE under the
                ' description. lines, the box height, matches how far Y moves: 30 for the row, 20
                ' for a note in column 15 and 20 after the row, so 70 with a note and 50 without.
                If Users_Check(27) = True Then
                    If DGD(15, S).Value <> "" Then
                        lines = 70
                    Else
                        lines = 50
                    End If
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 140, lines))
                    End If
                    strFormat.Alignment = StringAlignment.Near
                    ' The description box stays 30 units high whatever lines is, so a long
                    ' description is cut with an ellipsis.
                    e.Graphics.DrawString(DGD(3, S).Value, FontEng, Brushes.Black, New RectangleF(5, Y, 140, 30), strFormat)
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, Y, 30, lines))
                    End If
                    strFormat.Alignment = StringAlignment.Center
                    ' Qty comes from column 8 when Users_Check(11) is set, otherwise from column
                    ' 9.
                    If Users_Check(11) = True Then
                        e.Graphics.DrawString(DGD(8, S).Value, FontEng1, Brushes.Black, New RectangleF(145, Y, 30, lines), strFormat)
                    Else
                        e.Graphics.DrawString(DGD(9, S).Value, FontEng1, Brushes.Black, New RectangleF(145, Y, 30, lines), strFormat)
                    End If
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, Y, 45, lines))
                    End If
                    strFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(Format(T1, "0.00"), FontEng, Brushes.Black, New RectangleF(175, Y, 45, lines), strFormat)

                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, Y, 50, lines))
                    End If
                    strFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(Format(Total1, "0.00"), FontEng, Brushes.Black, New RectangleF(220, Y, 50, lines), strFormat)

                    ' The column 2 code is matched against Stock_A with single quotes doubled; DS
                    ' is cleared right after so the next row's lookup starts empty.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(DGD(2, S).Value), "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        strFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, FontEng, Brushes.Black, New RectangleF(5, Y + 30, 140, 20), strFormat)
                    End If
                    DS.Clear()
                    Y += 30
                    If DGD(15, S).Value <> "" Then
                        strFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(DGD(15, S).Value, FontEng, Brushes.Black, New RectangleF(5, Y + 20, 140, 20), strFormat)
                        Y += 20
                    End If

                Else
                    ' In the plain layout Y moves 20 for a note, 10 of spacing and 20 after the
                    ' row, giving the 50 or 30 used for lines.
                    If DGD(15, S).Value <> "" Then
                        lines = 50
                    Else
                        lines = 30
                    End If
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 140, lines))
                    End If
                    strFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(DGD(3, S).Value, FontEng, Brushes.Black, New RectangleF(5, Y, 140, 30), strFormat)
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, Y, 30, lines))
                    End If
                    strFormat.Alignment = StringAlignment.Center
                    If Users_Check(11) = True Then
                        e.Graphics.DrawString(DGD(8, S).Value, FontEng1, Brushes.Black, New RectangleF(145, Y, 30, lines), strFormat)
                    Else
                        e.Graphics.DrawString(DGD(9, S).Value, FontEng1, Brushes.Black, New RectangleF(145, Y, 30, lines), strFormat)
                    End If
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, Y, 45, lines))
                    End If
                    strFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(Format(T1, "0.00"), FontEng, Brushes.Black, New RectangleF(175, Y, 45, lines), strFormat)

                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, Y, 50, lines))
                    End If
                    strFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(Format(Total1, "0.00"), FontEng, Brushes.Black, New RectangleF(220, Y, 50, lines), strFormat)

                    If DGD(15, S).Value <> "" Then
                        strFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(DGD(15, S).Value, FontEng, Brushes.Black, New RectangleF(5, Y + 30, 140, 20), strFormat)
                        Y += 20
                    End If
                    Y += 10
                End If


                Y += 20
            End If

            ' When cells are not boxed, a rule follows every row; for a blank row it lands on the
            ' same Y as the previous one.
            If Users_EmpChk(93) = False Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y, 265, 1))
            End If

        Next
        DGD = Nothing
        strFormat.Alignment = StringAlignment.Near


        ' And binds tighter than Or, so this reads (Audit checked, MVAT non-zero and
        ' Users_Check(5) set) or (Audit clear and MVAT non-zero); then TotalAll is labelled as
        ' including VAT, any other non-zero MVAT labels it as without VAT, and no VAT labels it a
        ' sub total.
        If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Or Audit.Checked = False And MVAT <> 0 Then
            e.Graphics.DrawString("Total Including VAT", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
        ElseIf MVAT <> 0 Then
            e.Graphics.DrawString("Total Without VAT", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
        ElseIf MVAT = 0 Then
            e.Graphics.DrawString("Sub Total", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
        End If

        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(TotalAll, "0.00"), FontEng, Brushes.Black, New RectangleF(145, Y, 125, 20), strFormat)
        ' Discount lines appear only for a non-zero SolH, printed with a trailing minus and
        ' followed by TotalAll less SolH.
        If Val(SolH.Text) <> 0 Then
            Y += 20
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolH.Text), "0.00") & "-", FontEng, Brushes.Black, New RectangleF(145, Y, 125, 20), strFormat)

            Y += 20
            Total2 = TotalAll - Val(SolH.Text)
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total After Discount", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Total2, "0.00"), FontEng, Brushes.Black, New RectangleF(145, Y, 125, 20), strFormat)

        End If
        ' Under the same condition as the first label, MVAT is taken off to show the amount
        ' without VAT (TotalAll 114, no discount, MVAT 14 gives 100); with any other non-zero
        ' MVAT, it is added instead.
        If Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Or Audit.Checked = False And MVAT <> 0 Then
            Y += 20
            Total2 = TotalAll - Val(SolH.Text) - MVAT
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total Without VAT", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Total2, "0.00"), FontEng, Brushes.Black, New RectangleF(145, Y, 125, 20), strFormat)

        ElseIf MVAT <> 0 Then
            Y += 20

            Total2 = TotalAll - Val(SolH.Text) + MVAT
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total Including VAT", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Total2, "0.00"), FontEng, Brushes.Black, New RectangleF(145, Y, 125, 20), strFormat)
        End If

        If MVAT <> 0 Then
            Y += 20
            strFormat.Alignment = StringAlignment.Near
            ' The rate from Users_ACC_T_VAT appears in the label only when it is non-zero.
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("VAT", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
            Else
                e.Graphics.DrawString("VAT (" & Users_ACC_T_VAT & "%)", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
            End If
            gStr = Format(MVAT, "0.00")
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(gStr, FontEng, Brushes.Black, New RectangleF(145, Y, 125, 20), strFormat)

        End If
        If Val(SolOther.Text) <> 0 Then
            Y += 20
            strFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Extra", FontEng, Brushes.Black, New RectangleF(5, Y, 140, 20), strFormat)
            strFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), FontEng, Brushes.Black, New RectangleF(145, Y, 125, 20), strFormat)
        End If
        strFormat.Alignment = StringAlignment.Near
        ' Total Amount prints SolNet as the form computed it, not a sum from TotalAll, and is
        ' boxed. Payment and Balance print tColor and tMensure as numbers; this handler does not
        ' set them.
        e.Graphics.DrawString("Total Amount", FontH, Brushes.Black, New RectangleF(5, Y + 20, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), FontH, Brushes.Black, New RectangleF(145, Y + 20, 125, 20), strFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, Y + 20, 125, 20))

        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Payment", FontEng1, Brushes.Black, New RectangleF(5, Y + 40, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(tColor), "0.00"), FontEng1, Brushes.Black, New RectangleF(145, Y + 40, 125, 20), strFormat)

        strFormat.Alignment = StringAlignment.Near
        e.Graphics.DrawString("Balance", FontEng1, Brushes.Black, New RectangleF(5, Y + 60, 140, 20), strFormat)
        strFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FontEng1, Brushes.Black, New RectangleF(145, Y + 60, 125, 20), strFormat)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, Y + 80, 265, 1))


        strFormat.Alignment = StringAlignment.Center
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If

        e.Graphics.DrawString(gStr, FontEng1, Brushes.Black, New RectangleF(5, Y + 100, 265, 20), strFormat)
        Y = Y + 140
        strFormat.Alignment = StringAlignment.Center
        For I As Integer = 0 To 4
            If Users_ACC_T_Users_Footer(I) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(I), FontEng, Brushes.Black, New RectangleF(5, Y, 265, 15), strFormat)
                Y += 15
            End If
        Next

        ' HasMorePages False ends the job with this page, and the fonts and StringFormat created
        ' above are then disposed.
        e.HasMorePages = False
        FontEng.Dispose() : FontEng1.Dispose() : FontEngHead.Dispose() : FontH.Dispose() : strFormat.Dispose()
    End Sub


End Class
