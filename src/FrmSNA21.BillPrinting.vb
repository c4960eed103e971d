' Renders a sales bill 265 units wide on a single page through a PrintPage handler. It draws a
' logo or header lines, the bill number and payment kind, the customer and address, a table with
' one block per filled grid row, then totals, payments and change, a copy counter and the footer.
' Layout hangs on one vertical cursor, MY1, which every block draws at and then advances, so each
' block's position depends on all earlier ones. Item prices and totals come from grid columns 10
' to 14 under the Audit checkbox, the MVAT amount and several Users_Check switches. Printing also
' raises the record's CPay count in Stock_F.
Partial Public Class FrmSNA21
    Inherits Form
    ''' <summary>
    ''' Vertical drawing position in page units. It is reset to 110 or 10 at the top of every page,
    ''' and each block adds its own height after drawing, so resizing a block shifts everything
    ''' below it.
    ''' </summary>
    Dim MY1 As Integer

    ''' <summary>
    ''' Draws the whole bill in one call. Besides drawing, it runs Stock_A and ACC_A lookups into
    ''' the shared DS and updates Stock_F, so every render has database effects.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' Per item row, A is the unit price shown and T the row total shown and summed.
        Dim T, A As Double
        Dim FontText As Font = New Font("Tahoma", 8)
        Dim FontTextB As Font = New Font("Tahoma", 8, FontStyle.Bold)
        Dim FontTextB12 As Font = New Font("Tahoma", 14, FontStyle.Bold)
        Dim FontTextT As Font = New Font("Tahoma", 10, FontStyle.Bold)
        Dim MyFormat As StringFormat = New StringFormat
        ' Sum adds up every printed T. SolAft first adds column 14 per row, but the summary
        ' overwrites it before each time it is drawn, so only those later values reach the page.
        Dim Sum, SolAft As Double
        ' MyN is the cell height of the current item block.
        Dim MyN As Integer
        Sum = 0
        MyN = 0
        SolAft = 0
        MyFormat.Alignment = StringAlignment.Center
        MyFormat.LineAlignment = StringAlignment.Center
        MyFormat.Trimming = StringTrimming.EllipsisCharacter
        ' Right-to-left direction suits the Arabic labels; the ellipsis marks text cut off at the
        ' edge of its rectangle.
        MyFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft

        ' The logo is read from Logo.Png in the startup folder and drawn 135 by 100 at (70, 5).
        ' The Using block releases the file, and the cursor starts at 110, just below the logo;
        ' without the file it starts at 10.
        If IO.File.Exists((Application.StartupPath & "\Logo.Png")) Then
            Using LogoImage As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImage, 70, 5, 135, 100)
            End Using
            MY1 = 110
        Else
            MY1 = 10
        End If
        MyFormat.Alignment = StringAlignment.Center
        If Users_ACC_T_Users_Header(0) <> "" And MY1 = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FontTextB12,
             Brushes.Black, New RectangleF(5, MY1, 265, 20), MyFormat)
            MY1 = MY1 + 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), FontText,
             Brushes.Black, New RectangleF(5, MY1, 265, 15), MyFormat)
            MY1 = MY1 + 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), FontText,
             Brushes.Black, New RectangleF(5, MY1, 265, 15), MyFormat)
            MY1 = MY1 + 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), FontText,
             Brushes.Black, New RectangleF(5, MY1, 265, 15), MyFormat)
            MY1 = MY1 + 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), FontText,
             Brushes.Black, New RectangleF(5, MY1, 265, 15), MyFormat)
            MY1 = MY1 + 15
        End If

        MyFormat.Alignment = StringAlignment.Far
        MY1 = MY1 + 10
        e.Graphics.DrawString("رقم : " & NumInv.Text, FontTextB12, Brushes.Black,
                       30, MY1, MyFormat)
        ' The bill number goes in the large font at x 30, with a payment label (cash, credit card
        ' or on account) beside it. A PayE other than Cash, Credit or Debit prints no label.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", FontText, Brushes.Black,
                        220, MY1, MyFormat)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", FontText, Brushes.Black,
                         180, MY1, MyFormat)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", FontText, Brushes.Black,
                         175, MY1, MyFormat)
        End If
        ' A rectangle 1 unit high serves as a horizontal rule here and in the rest of the method.
        e.Graphics.DrawRectangle(Pens.Black,
                   New Rectangle(5, MY1 + 20, 265, 1))
        MyFormat.Alignment = StringAlignment.Near
        ' On-account (Debit) bills name the customer from SName; other bills use the Customer box.
        If PayE = "Debit" Then
            e.Graphics.DrawString("الزبون : " & SName.Text, FontTextB, Brushes.Black,
                    New RectangleF(5, MY1 + 20, 260, 30), MyFormat)
        Else
            e.Graphics.DrawString("الزبون : " & Customer.Text, FontTextB, Brushes.Black,
                    New RectangleF(5, MY1 + 20, 260, 30), MyFormat)
        End If
        ' 50 units cover the number line and the customer line just drawn.
        MY1 = MY1 + 50
        gStr = Note.Text
        ' A non-empty Note is used as is. Otherwise the address comes from ACC_A, looked up by
        ' SCode for Debit bills or by CCode when NCustomer is non-zero, with quotes in the code
        ' doubled for the SQL literal.
        If PayE = "Debit" And gStr = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                ' Addr1 to Addr4 and Phone3 are joined with " / ", skipping empty ones. For
                ' example, Addr1 "A", an empty Addr2 and Addr3 "C" give "A / C"; with Addr1 empty
                ' the text starts at the first non-empty field.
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
            ' Clearing DS leaves its tables empty before the next query fills the shared DataSet.
            DS.Clear()
        ElseIf NCustomer <> 0 And gStr = "" Then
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
        ' The address gets a centred box 40 units high, and the cursor moves only when there is
        ' something to print.
        If gStr <> "" Then
            MyFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, FontText, Brushes.Black,
                              New RectangleF(5, MY1, 265, 40), MyFormat)
            MY1 = MY1 + 40
        End If

        ' Users_EmpChk(93) picks the table style: True boxes every cell, False draws only
        ' horizontal rules between rows. The heading cells are total (x 5, width 50), unit price
        ' (55, 45), quantity (100, 30) and item (130, 140), spanning 5 to 270. Item rows use the
        ' same columns.
        If Not Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black,
                       New Rectangle(5, MY1, 265, 1))
        End If
        If Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black,
                       New Rectangle(5, MY1, 50, 20))
        End If
        MyFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", FontTextB, Brushes.Black,
                              New RectangleF(5, MY1, 50, 20), MyFormat)
        If Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black,
                       New Rectangle(55, MY1, 45, 20))
        End If
        MyFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", FontTextB, Brushes.Black,
                              New RectangleF(55, MY1, 45, 20), MyFormat)
        If Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black,
                       New Rectangle(100, MY1, 30, 20))
        End If
        MyFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", FontTextB, Brushes.Black,
                              New RectangleF(100, MY1, 30, 20), MyFormat)
        If Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black,
                       New Rectangle(130, MY1, 140, 20))
        End If
        MyFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", FontTextB, Brushes.Black,
                              New RectangleF(130, MY1, 140, 20), MyFormat)
        MY1 = MY1 + 20
        If Not Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black,
                       New Rectangle(5, MY1, 265, 1))
        End If
        ' DG is a local alias for DG1, so the With block reads the bill's grid.
        Dim DG As DataGridView = DG1
        With DG
            For i As Integer = 0 To .RowCount - 1
                ' Rows with an empty column 2 add nothing to the sums and do not move the cursor.
                ' In rule style the separator at the end of the loop is still drawn for them at
                ' the same height.
                If .Item(2, i).Value <> "" Then
                    ' With Audit checked, non-zero MVAT and Users_Check(5) True, unit price A adds
                    ' the VAT percent (column 11) to column 12. When Users_Check(20) is also True,
                    ' the discount percent (column 10) is taken off first. Example with column 12
                    ' = 100, column 10 = 10 and column 11 = 15: 115 without the discount step, 90
                    ' then 103.5 with it. Otherwise A is 90 when Users_Check(20) is True, else
                    ' 100.
                    If Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(20) = False And Users_Check(5) = True Then
                        A = Math.Round(Val(.Item(12, i).Value) + (Val(.Item(12, i).Value) * Val(.Item(11, i).Value) / 100), Users_Digits)
                    ElseIf Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(20) = True And Users_Check(5) = True Then
                        A = Math.Round(Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(.Item(10, i).Value) / 100 +
                                   (((Val(.Item(12, i).Value) - (Val(.Item(12, i).Value) * Val(.Item(10, i).Value) / 100))) * Val(.Item(11, i).Value) / 100), Users_Digits)
                    ElseIf Users_Check(20) = True Then
                        A = Math.Round(Val(.Item(12, i).Value) - Val(.Item(12, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    Else
                        A = Math.Round(Val(.Item(12, i).Value), Users_Digits)
                    End If
                    ' Row total T adds the VAT amount in column 14 to column 13 under the same
                    ' Audit, MVAT and Users_Check(5) condition; otherwise it is column 13 alone.
                    If Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(5) = True Then
                        T = Math.Round(Val(.Item(13, i).Value) + Val(.Item(14, i).Value), Users_Digits)
                    Else
                        T = Math.Round(Val(.Item(13, i).Value), Users_Digits)
                    End If
                    Sum = Sum + T
                    SolAft = SolAft + Val(.Item(14, i).Value)
                    ' Users_Check(27) True gives the tall layout, with the item's NameE from
                    ' Stock_A under the name. Its cells are 50 high, or 70 with a note in column
                    ' 15. The short layout uses 30, or 50 with a note.
                    If Users_Check(27) = True Then

                        If .Item(15, i).Value <> "" Then
                            MyN = 70
                        Else
                            MyN = 50
                        End If
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black,
                                                    New Rectangle(5, MY1, 50, MyN))
                        End If
                        MyFormat.Alignment = StringAlignment.Near
                        ' T and A are Doubles turned into text implicitly for DrawString.
                        e.Graphics.DrawString(T, FontText, Brushes.Black,
                                              New RectangleF(5, MY1, 50, MyN), MyFormat)
                        '--------------------------------------------------------------
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black,
                                                    New Rectangle(55, MY1, 45, MyN))
                        End If
                        MyFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(A, FontText, Brushes.Black,
                                              New RectangleF(55, MY1, 45, MyN), MyFormat)
                        '-----------------------------------------------------------------
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black,
                                                   New Rectangle(100, MY1, 30, MyN))
                        End If
                        MyFormat.Alignment = StringAlignment.Center
                        ' The quantity cell shows column 8 when Users_Check(11) is True, otherwise
                        ' column 9.
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, i).Value, FontTextB, Brushes.Black,
                                                  New RectangleF(100, MY1, 30, MyN), MyFormat)
                        Else
                            e.Graphics.DrawString(.Item(9, i).Value, FontTextB, Brushes.Black,
                                                   New RectangleF(100, MY1, 30, MyN), MyFormat)
                        End If
                        '----------------------------------------
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black,
                                                   New Rectangle(130, MY1, 140, MyN))
                        End If
                        MyFormat.Alignment = StringAlignment.Near
                        ' The name box is 30 high whatever MyN is, leaving room below it for NameE
                        ' and the note.
                        e.Graphics.DrawString(.Item(3, i).Value, FontText, Brushes.Black,
                                              New RectangleF(130, MY1, 140, 30), MyFormat)

                        '-----------------------
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i).Value), "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            MyFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, FontText, Brushes.Black,
                                                 New RectangleF(130, MY1 + 30, 140, 20), MyFormat)
                        End If
                        DS.Clear()
                        '----------------------
                        MY1 = MY1 + 30
                        If .Item(15, i).Value <> "" Then
                            MyFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i).Value, FontText, Brushes.Black,
                                              New RectangleF(130, MY1 + 20, 140, 20), MyFormat)
                            MY1 = MY1 + 20
                        End If
                    Else
                        If .Item(15, i).Value <> "" Then
                            MyN = 50
                        Else
                            MyN = 30
                        End If
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black,
                                                   New Rectangle(5, MY1, 50, MyN))
                        End If
                        MyFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(T, FontText, Brushes.Black,
                                              New RectangleF(5, MY1, 50, MyN), MyFormat)
                        '--------------------------------------------------------
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black,
                                                  New Rectangle(55, MY1, 45, MyN))
                        End If
                        MyFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(A, FontText, Brushes.Black,
                                              New RectangleF(55, MY1, 45, MyN), MyFormat)
                        '------------------------------------------------------------
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black,
                                                 New Rectangle(100, MY1, 30, MyN))
                        End If
                        MyFormat.Alignment = StringAlignment.Center
                        If Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, i).Value, FontTextB, Brushes.Black,
                                                  New RectangleF(100, MY1, 30, MyN), MyFormat)
                        Else
                            e.Graphics.DrawString(.Item(9, i).Value, FontTextB, Brushes.Black,
                                                  New RectangleF(100, MY1, 30, MyN), MyFormat)
                        End If
                        '---------------------------------------
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black,
                                                 New Rectangle(130, MY1, 140, MyN))
                        End If
                        MyFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, i).Value, FontText, Brushes.Black,
                                              New RectangleF(130, MY1, 140, 30), MyFormat)
                        If .Item(15, i).Value <> "" Then
                            MyFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, i).Value, FontText, Brushes.Black,
                                                  New RectangleF(130, MY1 + 30, 140, 20), MyFormat)
                            MY1 = MY1 + 20
                        End If
                        ' Short-layout steps: 20 for a note, this 10, then 20 after the branch,
                        ' giving 30 without a note and 50 with one, matching MyN.
                        MY1 = MY1 + 10
                    End If
                    MY1 = MY1 + 20
                End If
                If Not Users_EmpChk(93) Then
                    e.Graphics.DrawRectangle(Pens.Black,
                                 New Rectangle(5, MY1, 265, 1))
                End If
            Next
        End With

        ' The first summary label says whether Sum includes VAT. It is included when Audit,
        ' non-zero MVAT and Users_Check(5) all hold, or when Audit is unchecked and MVAT is
        ' non-zero. It is excluded for other non-zero MVAT, and a plain total is shown when MVAT
        ' is 0. The same test chooses the second total line below.
        MyFormat.Alignment = StringAlignment.Near
        If (Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And Val(MVAT.Text) <> 0) Then
            e.Graphics.DrawString("المجموع شامل الضريبة", FontText, Brushes.Black,
                                               New RectangleF(65, MY1, 205, 20), MyFormat)
        ElseIf Val(MVAT.Text) <> 0 Then
            e.Graphics.DrawString("المجموع بدون الضريبة", FontText, Brushes.Black,
                                               New RectangleF(65, MY1, 205, 20), MyFormat)
        ElseIf Val(MVAT.Text) = 0 Then
            e.Graphics.DrawString("المجموع فقط", FontText, Brushes.Black,
                                               New RectangleF(65, MY1, 205, 20), MyFormat)
        End If

        ' Each summary value goes in the 60-wide cell at x 5 and its label in the 205-wide cell at
        ' x 65.
        e.Graphics.DrawString(Math.Round(Sum, Users_Digits), FontText, Brushes.Black,
                                               New RectangleF(5, MY1, 60, 20), MyFormat)
        ' A non-zero SolH adds a discount line and the total after it: Sum 230 with SolH 30 prints
        ' 30- and 200.
        If Val(SolH.Text) <> 0 Then
            MY1 = MY1 + 20
            e.Graphics.DrawString("حسم ممنوح", FontText, Brushes.Black,
                                         New RectangleF(65, MY1, 205, 20), MyFormat)
            e.Graphics.DrawString(SolH.Text & "-", FontText, Brushes.Black,
                                         New RectangleF(5, MY1, 60, 20), MyFormat)
            MY1 = MY1 + 20
            SolAft = Sum - Val(SolH.Text)
            e.Graphics.DrawString("المجموع بعد الحسم", FontText, Brushes.Black,
                                        New RectangleF(65, MY1, 205, 20), MyFormat)
            e.Graphics.DrawString(Math.Round(SolAft, Users_Digits), FontText, Brushes.Black,
                                          New RectangleF(5, MY1, 60, 20), MyFormat)
        End If

        ' The second total is the counterpart of Sum: when Sum included VAT it prints Sum − SolH −
        ' MVAT (230 − 30 − 30 = 170), otherwise Sum − SolH + MVAT. With MVAT at 0 neither line
        ' prints.
        If (Audit.Checked = True And Val(MVAT.Text) <> 0 And Users_Check(5) = True) Or (Audit.Checked = False And Val(MVAT.Text) <> 0) Then
            MY1 = MY1 + 20
            SolAft = Sum - Val(SolH.Text) - Val(MVAT.Text)
            e.Graphics.DrawString("المجموع بدون الضريبة", FontText, Brushes.Black,
                                         New RectangleF(65, MY1, 205, 20), MyFormat)
            e.Graphics.DrawString(Math.Round(SolAft, Users_Digits), FontText, Brushes.Black,
                                            New RectangleF(5, MY1, 60, 20), MyFormat)
        Else
            If Val(MVAT.Text) <> 0 Then
                MY1 = MY1 + 20
                SolAft = Sum - Val(SolH.Text) + Val(MVAT.Text)
                e.Graphics.DrawString("المجموع شامل الضريبة", FontText, Brushes.Black,
                                            New RectangleF(65, MY1, 205, 20), MyFormat)
                e.Graphics.DrawString(Math.Round(SolAft, Users_Digits), FontText, Brushes.Black,
                                                New RectangleF(5, MY1, 60, 20), MyFormat)
            End If
        End If
        If Val(MVAT.Text) <> 0 Then
            MY1 = MY1 + 20
            ' The rate is shown in brackets only when Users_ACC_T_VAT is non-zero.
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("ضريبة القيمة المضافة", FontText, Brushes.Black,
                                            New RectangleF(65, MY1, 205, 20), MyFormat)
            Else
                e.Graphics.DrawString("ضريبة القيمة المضافة (" & Users_ACC_T_VAT & "%)", FontText, Brushes.Black,
                                            New RectangleF(65, MY1, 205, 20), MyFormat)
            End If
            e.Graphics.DrawString(MVAT.Text, FontText, Brushes.Black,
                                 New RectangleF(5, MY1, 60, 20), MyFormat)
        End If
        If Val(SolOther.Text) <> 0 Then
            MY1 = MY1 + 20
            e.Graphics.DrawString("الإضافي", FontText, Brushes.Black,
                             New RectangleF(65, MY1, 205, 20), MyFormat)
            e.Graphics.DrawString(SolOther.Text, FontText, Brushes.Black,
                         New RectangleF(5, MY1, 60, 20), MyFormat)
        End If
        ' The final total, bold and boxed, is drawn at MY1 + 20 without moving MY1, so the payment
        ' lines below use offsets 40, 60 and 80 from the same base.
        e.Graphics.DrawString("المجموع النهائي", FontTextT, Brushes.Black,
                             New RectangleF(65, MY1 + 20, 205, 20), MyFormat)
        e.Graphics.DrawString(SolNet.Text, FontTextT, Brushes.Black,
                             New RectangleF(5, MY1 + 20, 100, 20), MyFormat)
        e.Graphics.DrawRectangle(Pens.Black,
                        New Rectangle(5, MY1 + 20, 100, 20))
        ' Debit bills list cash, card, on account and change (PCash, PCredit, PDebit, tMensure).
        ' MY1 moves 20 twice so the closing rule at MY1 + 80 lands 20 below the fourth line. For
        ' other bills it lands 20 below their two lines, tColor received and tMensure change.
        If PayE = "Debit" Then
            e.Graphics.DrawString("المقبوض (نقداً)", FontTextB, Brushes.Black,
                             New RectangleF(65, MY1 + 40, 205, 20), MyFormat)
            e.Graphics.DrawString(PCash, FontTextB, Brushes.Black,
                         New RectangleF(5, MY1 + 40, 60, 20), MyFormat)
            MY1 = MY1 + 20
            e.Graphics.DrawString("المقبوض (بطاقة إئتمان)", FontTextB, Brushes.Black,
                             New RectangleF(65, MY1 + 40, 205, 20), MyFormat)
            e.Graphics.DrawString(PCredit, FontTextB, Brushes.Black,
                         New RectangleF(5, MY1 + 40, 60, 20), MyFormat)

            e.Graphics.DrawString("على الحساب", FontTextB, Brushes.Black,
                            New RectangleF(65, MY1 + 60, 205, 20), MyFormat)
            e.Graphics.DrawString(PDebit, FontTextB, Brushes.Black,
                        New RectangleF(5, MY1 + 60, 60, 20), MyFormat)
            e.Graphics.DrawString("الباقي", FontTextB, Brushes.Black,
                           New RectangleF(65, MY1 + 80, 205, 20), MyFormat)
            e.Graphics.DrawString(tMensure, FontTextB, Brushes.Black,
                       New RectangleF(5, MY1 + 80, 60, 20), MyFormat)
            MY1 = MY1 + 20
        Else
            e.Graphics.DrawString("المقبوض", FontTextB, Brushes.Black,
                           New RectangleF(65, MY1 + 40, 205, 20), MyFormat)
            e.Graphics.DrawString(tColor, FontTextB, Brushes.Black,
                       New RectangleF(5, MY1 + 40, 60, 20), MyFormat)
            e.Graphics.DrawString("الباقي", FontTextB, Brushes.Black,
                           New RectangleF(65, MY1 + 60, 205, 20), MyFormat)
            e.Graphics.DrawString(tMensure, FontTextB, Brushes.Black,
                       New RectangleF(5, MY1 + 60, 60, 20), MyFormat)
        End If
        e.Graphics.DrawRectangle(Pens.Black,
                  New Rectangle(5, MY1 + 80, 265, 1))
        ' Each call for a saved bill (NumRec non-zero) raises CPay by one and writes it to
        ' Stock_F's CPay for that Number, and the raised value is what gets printed next. CPay -1
        ' turns counting off.
        If NumRec <> 0 And CPay <> -1 Then
            CPay = CPay + 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        ' With Send False the count is preceded by a request word; otherwise only the count and
        ' the copy word are printed.
        If Not Send Then
            MyFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString("طلب " & CPay & " نسخة", FontTextB, Brushes.Black,
                                New RectangleF(5, MY1 + 80, 265, 20), MyFormat)
        Else
            MyFormat.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " نسخة", FontTextB, Brushes.Black,
                                New RectangleF(5, MY1 + 80, 265, 20), MyFormat)
        End If
        MyFormat.Alignment = StringAlignment.Center
        ' The print time, with the salesman when one is chosen, goes under the copy line.
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If

        e.Graphics.DrawString(gStr, FontTextB, Brushes.Black,
                        New RectangleF(5, MY1 + 100, 265, 20), MyFormat)
        ' 140 units clear the copy and time lines before footer entries 0 to 4, each 15 high and
        ' skipped when empty.
        MY1 = MY1 + 140
        MyFormat.Alignment = StringAlignment.Center
        For I As Integer = 0 To 4
            If Users_ACC_T_Users_Footer(I) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(I), FontText, Brushes.Black,
                                  New RectangleF(5, MY1, 265, 15), MyFormat)
                MY1 = MY1 + 15
            End If
        Next
        ' The bill ends on this page. The fonts and StringFormat were created for this call and
        ' are released here; the stock brushes and pens are shared and not disposed.
        e.HasMorePages = False
        FontText.Dispose()
        FontTextB.Dispose()
        FontTextB12.Dispose()
        FontTextT.Dispose()
        MyFormat.Dispose()
    End Sub
End Class
