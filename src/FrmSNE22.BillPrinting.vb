' Draws a one-page receipt for the sale shown on the form. The page starts with a logo or header
' lines, then the invoice number and payment kind, and the customer with an address read from
' ACC_A. Each filled grid row gets a block with a computed unit price and line amount, followed by
' discount, VAT and extra totals, payment and change lines, a copy counter saved to Stock_F, the
' print time and the footer lines. Layout goes downward through the running offset I1, on a strip
' 265 units wide that starts at x = 5. The shared DS dataset is cleared after each lookup, and
' CPay is read and advanced.
Partial Public Class FrmSNE22
    Inherits System.Windows.Forms.Form





    ''' <summary>
    ''' Its signature matches the PrintDocument.PrintPage event, and it does nothing until it is
    ''' attached to one.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim Total As Double
        Dim LineAmount As Double
        Dim I1 As Integer
        Dim MFont As Font
        Dim MFont10 As Font
        Dim MFont14 As Font
        Dim MFont10B As Font
        Dim CFormat As StringFormat
        ' Amount collects the printed line amounts for the totals section, and Chk holds the
        ' height of the current row's cell boxes.
        Dim Amount As Double = 0
        Dim Chk As Integer = 0
        Dim SubTotal As Double = 0

        Dim RC As Integer
        ' The fonts and the string format are created on every call and disposed at the end of the
        ' handler.
        MFont = New Font("Tahoma", 8)
        MFont10 = New Font("Tahoma", 8, FontStyle.Bold)
        MFont14 = New Font("Tahoma", 14, FontStyle.Bold)
        MFont10B = New Font("Tahoma", 10, FontStyle.Bold)
        CFormat = New StringFormat
        CFormat.Alignment = StringAlignment.Center
        CFormat.LineAlignment = StringAlignment.Center
        CFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim I As Integer
        Dim K As Integer

        Dim DG1 As DataGridView
        Dim RecCount As Integer
        Dim bFlag As Boolean
        ' The logo is read from the application startup folder and drawn 135 by 100 at (5, 70) in
        ' x/y terms as (70, 5). Text then starts at 110 below it, or at 10 when there is no logo.
        bFlag = IO.File.Exists(Application.StartupPath & "\Logo.Png")
        If bFlag = True Then
            Using LogoImage As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImage, 70, 5, 135, 100)
            End Using
            I1 = 110
        Else
            I1 = 10
        End If
        CFormat.Alignment = StringAlignment.Center
        If Not Users_ACC_T_Users_Header(0) = "" And I1 = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), MFont14, Brushes.Black, New RectangleF(5, I1, 265, 20), CFormat)
            I1 = I1 + 20
        End If
        ' Each non-empty header line takes 15 units, and blank lines take no space.
        If Not Users_ACC_T_Users_Header(1) = "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), MFont, Brushes.Black, New RectangleF(5, I1, 265, 15), CFormat)
            I1 = I1 + 15
        End If
        If Not Users_ACC_T_Users_Header(2) = "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), MFont, Brushes.Black, New RectangleF(5, I1, 265, 15), CFormat)
            I1 = I1 + 15
        End If
        If Not Users_ACC_T_Users_Header(3) = "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), MFont, Brushes.Black, New RectangleF(5, I1, 265, 15), CFormat)
            I1 = I1 + 15
        End If
        If Not Users_ACC_T_Users_Header(4) = "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), MFont, Brushes.Black, New RectangleF(5, I1, 265, 15), CFormat)
            I1 = I1 + 15
        End If

        CFormat.Alignment = StringAlignment.Near

        I1 = I1 + 10



        e.Graphics.DrawString("No : " & NumInv.Text, MFont14, Brushes.Black, 20, I1, CFormat)

        ' Any PayE value other than these three prints no label. The x positions differ so that
        ' labels of different lengths end near the right edge.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", MFont, Brushes.Black, 220, I1, CFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", MFont, Brushes.Black, 180, I1, CFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", MFont, Brushes.Black, 200, I1, CFormat)
        End If

        ' A rectangle one unit high serves as a horizontal rule under the number line.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I1 + 20, 265, 1))

        ' Debit sales name the customer from SName, and other sales use Customer.
        If PayE = "Debit" Then
            e.Graphics.DrawString("Customer : " & SName.Text, MFont10, Brushes.Black, New RectangleF(5, I1 + 20, 260, 30), CFormat)
        Else
            e.Graphics.DrawString("Customer : " & Customer.Text, MFont10, Brushes.Black, New RectangleF(5, I1 + 20, 260, 30), CFormat)

        End If

        ' Skipping 50 units clears the rule and the customer box, which is 30 high.
        I1 = I1 + 50

        ' A non-empty Note is printed in place of the address lookup. gStr is reused later for the
        ' VAT and date text.
        gStr = Note.Text

        If PayE = "Debit" And gStr = "" Then
            ' Replace doubles any single quote, so the code stays inside the SQL string literal.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                ' Addr2, Addr3, Addr4 and Phone3 are each appended after " / " when text already
                ' exists, or become the text when it is empty, and blank fields are skipped. For
                ' example, "", "A", "", "B", "" gives "A / B".
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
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
            ' Removes the rows just read, so the dataset is empty for the next lookup into it.
            DS.Clear()
        Else
            ' Non-debit sales look up an address only when NCustomer is non-zero, and they use
            ' CCode instead of SCode.
            If NCustomer <> 0 And gStr = "" Then
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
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
        End If
        ' The address box is a fixed 40 units high, and text that does not fit is cut off with an
        ' ellipsis through CFormat's trimming.
        If gStr <> "" Then
            CFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, MFont, Brushes.Black, New RectangleF(5, I1, 265, 40), CFormat)
            I1 = I1 + 40
        End If


        ' Users_EmpChk(93) picks the table style. False draws horizontal rules, and true draws a
        ' box around each cell. The columns sit at x 5, 145, 175 and 220 with widths 140, 30, 45
        ' and 50, so both styles end at 270.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I1, 265, 1))
        End If
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I1, 140, 20))

        End If
        CFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", MFont10, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, I1, 30, 20))

        End If
        CFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", MFont10, Brushes.Black, New RectangleF(145, I1, 30, 20), CFormat)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, I1, 45, 20))

        End If
        CFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", MFont10, Brushes.Black, New RectangleF(175, I1, 45, 20), CFormat)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, I1, 50, 20))

        End If
        CFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", MFont10, Brushes.Black, New RectangleF(220, I1, 50, 20), CFormat)
        I1 = I1 + 20
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I1, 265, 1))
        End If

        ' The local DG1 refers to the form's grid. Rows from 0 to RowCount - 1 are all visited,
        ' and a row with an empty column 2 draws nothing except the rule.
        DG1 = Me.DG1
        RC = 0
        RecCount = DG1.RowCount - 1
        For K = RC To RecCount
            If DG1.Item(2, K).Value <> "" Then
                ' Total is the unit price printed for the line. With 100 in column 12, 10 in
                ' column 10 and 5 in column 11: the first case gives 105, the second gives 90 +
                ' 4.5 = 94.5, and the else branch gives 90 when Users_Check(20) is set or 100 when
                ' it is not. Each result is rounded to Users_Digits.
                If Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(20) = False And Users_Check(5) Then
                    Total = Math.Round(Val(DG1.Item(12, K).Value) + Val(DG1.Item(12, K).Value) * Val(DG1.Item(11, K).Value) / 100, Users_Digits)

                ElseIf Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(20) And Users_Check(5) Then
                    Total = Math.Round(Val(DG1.Item(12, K).Value) - Val(DG1.Item(12, K).Value) * Val(DG1.Item(10, K).Value) / 100 + (Val(DG1.Item(12, K).Value) - Val(DG1.Item(12, K).Value) * Val(DG1.Item(10, K).Value) / 100) * Val(DG1.Item(11, K).Value) / 100, Users_Digits)


                Else
                    If Users_Check(20) = True Then
                        Total = Math.Round(Val(DG1.Item(12, K).Value) - Val(DG1.Item(12, K).Value) * Val(DG1.Item(10, K).Value) / 100, Users_Digits)
                    Else
                        Total = Math.Round(Val(DG1.Item(12, K).Value), Users_Digits)

                    End If
                End If
                ' Under the same audit, VAT and Users_Check(5) condition, column 14 is added to
                ' column 13. Otherwise the line amount is column 13 alone.
                If Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(5) = True Then
                    LineAmount = Math.Round(Val(DG1.Item(13, K).Value) + Val(DG1.Item(14, K).Value), Users_Digits)
                Else
                    LineAmount = Math.Round(Val(DG1.Item(13, K).Value), Users_Digits)

                End If
                Amount = Amount + LineAmount
                SubTotal = SubTotal + Val(DG1.Item(14, K).Value)

                ' When Users_Check(27) is set, each row also shows the Stock_A NameE under the
                ' description. The rows are then 50 units high, or 70 with a note in column 15,
                ' instead of 30 or 50.
                If Users_Check(27) = True Then
                    If DG1.Item(15, K).Value <> "" Then
                        Chk = 70

                    Else
                        Chk = 50
                    End If
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I1, 140, Chk))
                    End If


                    CFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(DG1.Item(3, K).Value, MFont, Brushes.Black, New RectangleF(5, I1, 140, 30), CFormat)

                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, I1, 30, Chk))
                    End If
                    CFormat.Alignment = StringAlignment.Center
                    If Users_Check(11) = True Then
                        ' Users_Check(11) chooses whether the quantity comes from column 8 or
                        ' column 9.
                        e.Graphics.DrawString(DG1.Item(8, K).Value, MFont10, Brushes.Black, New RectangleF(145, I1, 30, Chk), CFormat)

                    Else
                        e.Graphics.DrawString(DG1.Item(9, K).Value, MFont10, Brushes.Black, New RectangleF(145, I1, 30, Chk), CFormat)

                    End If
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, I1, 45, Chk))
                    End If
                    CFormat.Alignment = StringAlignment.Far
                    ' Values are rounded to Users_Digits but always printed with exactly two
                    ' decimals.
                    e.Graphics.DrawString(Format(Total, "0.00"), MFont, Brushes.Black, New RectangleF(175, I1, 45, Chk), CFormat)

                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, I1, 50, Chk))
                    End If
                    CFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(Format(LineAmount, "0.00"), MFont, Brushes.Black, New RectangleF(220, I1, 50, Chk), CFormat)

                    ' One Stock_A query runs for each printed row, and its result is cleared right
                    ' after use.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DG1.Item(2, K).Value.ToString, "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        CFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, MFont, Brushes.Black, New RectangleF(5, I1 + 30, 140, 20), CFormat)

                    End If
                    DS.Clear()
                    ' The 30 here, plus 20 for a note, plus the 20 added after the branch gives 50
                    ' or 70. That matches Chk, so the next row starts just below the boxes.
                    I1 = I1 + 30
                    If DG1.Item(15, K).Value <> "" Then
                        CFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(DG1.Item(15, K).Value, MFont, Brushes.Black, New RectangleF(5, I1 + 20, 140, 20), CFormat)
                        I1 = I1 + 20

                    End If
                Else
                    If DG1.Item(15, K).Value <> "" Then
                        Chk = 50
                    Else
                        Chk = 30
                    End If
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I1, 140, Chk))
                    End If


                    CFormat.Alignment = StringAlignment.Near
                    e.Graphics.DrawString(DG1.Item(3, K).Value, MFont, Brushes.Black, New RectangleF(5, I1, 140, 30), CFormat)

                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, I1, 30, Chk))
                    End If
                    CFormat.Alignment = StringAlignment.Center
                    If Users_Check(11) = True Then
                        e.Graphics.DrawString(DG1.Item(8, K).Value, MFont10, Brushes.Black, New RectangleF(145, I1, 30, Chk), CFormat)

                    Else
                        e.Graphics.DrawString(DG1.Item(9, K).Value, MFont10, Brushes.Black, New RectangleF(145, I1, 30, Chk), CFormat)

                    End If
                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, I1, 45, Chk))
                    End If
                    CFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(Format(Total, "0.00"), MFont, Brushes.Black, New RectangleF(175, I1, 45, Chk), CFormat)

                    If Users_EmpChk(93) = True Then
                        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, I1, 50, Chk))
                    End If
                    CFormat.Alignment = StringAlignment.Far
                    e.Graphics.DrawString(Format(LineAmount, "0.00"), MFont, Brushes.Black, New RectangleF(220, I1, 50, Chk), CFormat)

                    If DG1.Item(15, K).Value <> "" Then
                        CFormat.Alignment = StringAlignment.Near
                        ' The note is drawn 30 below the row top, before I1 moves. The 20 + 10 +
                        ' 20 added to I1 then gives 50 with a note or 30 without, matching Chk.
                        e.Graphics.DrawString(DG1.Item(15, K).Value, MFont, Brushes.Black, New RectangleF(5, I1 + 30, 140, 20), CFormat)
                        I1 = I1 + 20

                    End If

                    I1 = I1 + 10

                End If
                I1 = I1 + 20
            End If
            ' In the unboxed style, every visited row gets a rule, including rows that were
            ' skipped.
            If Users_EmpChk(93) = False Then
                e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I1, 265, 1))
            End If

        Next
        DG1 = Nothing
        CFormat.Alignment = StringAlignment.Near
        ' The label depends on how the line amounts were built. If VAT is already included, the
        ' first figure is labeled with VAT and the figure at the second step takes VAT out.
        ' Otherwise it is the reverse. For example, with Amount 105, discount 5 and VAT 5, the
        ' lines show 105, 5-, 100 after discount and 95 without VAT.
        If (Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And Val(MVAT.Text) <> 0) Then
            e.Graphics.DrawString("Total Including VAT", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)

        ElseIf Val(MVAT.Text) <> 0 Then
            e.Graphics.DrawString("Total Without VAT", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)
        ElseIf Val(MVAT.Text) = 0 Then
            e.Graphics.DrawString("Sub Total", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)
        End If


        CFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Amount, "0.00"), MFont, Brushes.Black, New RectangleF(145, I1, 125, 20), CFormat)
        ' The discount prints with a trailing minus sign, then the total after discount is
        ' printed.
        If Val(SolH.Text) <> 0 Then
            I1 = I1 + 20
            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)
            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolH.Text), "0.00") & "-", MFont, Brushes.Black, New RectangleF(145, I1, 125, 20), CFormat)
            I1 = I1 + 20
            SubTotal = Amount - Val(SolH.Text)
            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total After Discount", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)
            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SubTotal, "0.00"), MFont, Brushes.Black, New RectangleF(145, I1, 125, 20), CFormat)

        End If

        If (Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And Val(MVAT.Text) <> 0) Then
            I1 = I1 + 20
            SubTotal = Amount - Val(SolH.Text) - Val(MVAT.Text)
            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total Without VAT", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)

            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SubTotal, "0.00"), MFont, Brushes.Black, New RectangleF(145, I1, 125, 20), CFormat)

        ElseIf Val(MVAT.Text) <> 0 Then
            I1 = I1 + 20
            SubTotal = Amount - Val(SolH.Text) + Val(MVAT.Text)
            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total Including VAT", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)

            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(SubTotal, "0.00"), MFont, Brushes.Black, New RectangleF(145, I1, 125, 20), CFormat)


        End If

        If Val(MVAT.Text) <> 0 Then
            I1 = I1 + 20
            CFormat.Alignment = StringAlignment.Near
            ' The rate is shown in the label only when Users_ACC_T_VAT is non-zero, and the VAT
            ' amount itself always comes from MVAT.
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("VAT", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)


            Else
                e.Graphics.DrawString("VAT (" & Users_ACC_T_VAT & "%)", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)


            End If

            gStr = Format(Val(MVAT.Text), "0.00")
            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(gStr, MFont, Brushes.Black, New RectangleF(145, I1, 125, 20), CFormat)

        End If

        ' The extra charge line appears only when SolOther is non-zero.
        If Val(SolOther.Text) <> 0 Then
            I1 = I1 + 20

            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Extra", MFont, Brushes.Black, New RectangleF(5, I1, 140, 20), CFormat)
            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), MFont, Brushes.Black, New RectangleF(145, I1, 125, 20), CFormat)

        End If
        CFormat.Alignment = StringAlignment.Near
        ' The boxed grand total is taken from SolNet as it stands and is not computed from the
        ' figures above.
        e.Graphics.DrawString("Total Amount", MFont10B, Brushes.Black, New RectangleF(5, I1 + 20, 140, 20), CFormat)
        CFormat.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), MFont10B, Brushes.Black, New RectangleF(145, I1 + 20, 125, 20), CFormat)


        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, I1 + 20, 125, 20))


        ' Debit sales print cash, credit card, on-account and change lines from PCash, PCredit,
        ' PDebit and tMensure. Adding 20 twice puts the closing rule 120 below the base instead of
        ' 80.
        If PayE = "Debit" Then
            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash Payment", MFont10, Brushes.Black, New RectangleF(5, I1 + 40, 140, 20), CFormat)
            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCash, "0.00"), MFont10, Brushes.Black, New RectangleF(145, I1 + 40, 125, 20), CFormat)

            I1 = I1 + 20
            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card Payment", MFont10, Brushes.Black, New RectangleF(5, I1 + 40, 140, 20), CFormat)
            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCredit, "0.00"), MFont10, Brushes.Black, New RectangleF(145, I1 + 40, 125, 20), CFormat)

            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("On Account", MFont10, Brushes.Black, New RectangleF(5, I1 + 60, 140, 20), CFormat)
            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PDebit, "0.00"), MFont10, Brushes.Black, New RectangleF(145, I1 + 60, 125, 20), CFormat)

            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", MFont10, Brushes.Black, New RectangleF(5, I1 + 80, 140, 20), CFormat)
            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), MFont10, Brushes.Black, New RectangleF(145, I1 + 80, 125, 20), CFormat)

            I1 = I1 + 20

        Else
            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Payment", MFont10, Brushes.Black, New RectangleF(5, I1 + 40, 140, 20), CFormat)
            CFormat.Alignment = StringAlignment.Far
            ' The payment figure is read from tColor, and the change figure from tMensure, both
            ' through Val.
            e.Graphics.DrawString(Format(Val(tColor), "0.00"), MFont10, Brushes.Black, New RectangleF(145, I1 + 40, 125, 20), CFormat)


            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", MFont10, Brushes.Black, New RectangleF(5, I1 + 60, 140, 20), CFormat)
            CFormat.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(tMensure), "0.00"), MFont10, Brushes.Black, New RectangleF(145, I1 + 60, 125, 20), CFormat)

        End If

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I1 + 80, 265, 1))


        ' When NumRec is set and CPay is not -1, the counter is increased and written to the
        ' Stock_F row with that Number before printing. For example, CPay 0 is printed as 1.
        If Not NumRec = 0 And Not CPay = -1 Then
            CPay = CPay + 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If

        ' When Send is false, the copy line starts with the word "Order".
        If Send = False Then
            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", MFont10, Brushes.Black, New RectangleF(5, I1 + 80, 265, 20), CFormat)

        Else
            CFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", MFont10, Brushes.Black, New RectangleF(5, I1 + 80, 265, 20), CFormat)

        End If
        CFormat.Alignment = StringAlignment.Center
        If Not SalesMan.Text = "" Then
            ' The printed time is the clock at the moment the page is drawn, followed by the
            ' salesman when one is entered.
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text

        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString

        End If
        e.Graphics.DrawString(gStr, MFont10, Brushes.Black, New RectangleF(5, I1 + 100, 265, 20), CFormat)

        ' Footer lines start 140 below, clearing the copy and date lines, and each non-empty
        ' footer line adds 15.
        I1 = I1 + 140
        CFormat.Alignment = StringAlignment.Center
        For I = 0 To 4
            If Not Users_ACC_T_Users_Footer(I) = "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(I), MFont, Brushes.Black, New RectangleF(5, I1, 265, 15), CFormat)
                I1 = I1 + 15
            End If
        Next

        ' Everything is drawn on a single page, however many rows there are.
        e.HasMorePages = False
        ' Releases the fonts and the format created at the top of the handler.
        MFont.Dispose() : MFont10.Dispose() : MFont14.Dispose() : MFont10B.Dispose() : CFormat.Dispose()

    End Sub

End Class
