' Draws one sales receipt page in a narrow column about 265 units wide: an optional logo or header
' lines, the invoice number and payment type, the customer and their address, a four-column item
' table built from the DG1 grid, a block of totals, tax and payments, a copy counter and footer
' lines. A single vertical offset, iTop, is advanced after each block, so the position of every
' block depends on what was drawn above it. Customer and item details are fetched through
' Read_To_DataSet into the DS dataset, which is cleared after each lookup. Printing also
' increments a copy counter and saves it for the record.
Imports System.IO
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Vertical drawing position in page units; it is reset to 110 or 10 at the start of every
    ''' page, so no value carries over between print jobs.
    ''' </summary>
    Dim iTop As Integer

    ''' <summary>
    ''' Has the PrintPage handler signature; it sets HasMorePages to False at the end, so the whole
    ''' receipt is laid out as one page.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' TColumn2Pos holds a row's unit price and TColumn1Pos its line total; SSum adds up the
        ' printed line totals and SSum1 adds up grid column 14, then is reused for the derived
        ' totals.
        Dim TColumn1Pos, TColumn2Pos As Double
        Dim ToLine, I, I6 As Integer
        Dim SSum, SSum1 As Double
        SSum = 0
        ToLine = 0
        SSum1 = 0
        Dim MyFont As New Font("Tahoma", 8)
        Dim MyFont1 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim MyFont2 As New Font("Tahoma", 14, FontStyle.Bold)
        Dim MyFont3 As New Font("Tahoma", 10, FontStyle.Bold)
        ' One StringFormat is reused for every string, with right-to-left flow and ellipsis
        ' trimming; only Alignment is changed before each block.
        Dim MyForm As New StringFormat
        MyForm.Alignment = StringAlignment.Center
        MyForm.LineAlignment = StringAlignment.Center
        MyForm.Trimming = StringTrimming.EllipsisCharacter
        MyForm.FormatFlags = StringFormatFlags.DirectionRightToLeft
        ' When Logo.Png is in the start folder it is drawn as a 135x100 image at (70,5) and
        ' content starts at 110; otherwise content starts at 10. Using disposes the image, which
        ' releases the lock on the file.
        If File.Exists(Application.StartupPath & "\Logo.Png") Then
            Using LogoImg As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImg, 70, 5, 135, 100)
            End Using
            iTop = 110
        Else
            iTop = 10
        End If
        MyForm.Alignment = StringAlignment.Center
        ' The first header line is printed only when there is no logo, because iTop is 10 only in
        ' that case, so the logo takes the place of that line.
        If Users_ACC_T_Users_Header(0) <> "" And iTop = 10 Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), MyFont2, Brushes.Black, New RectangleF(5, iTop, 265, 20), MyForm)
            iTop += 20
        End If
        If Users_ACC_T_Users_Header(1) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), MyFont, Brushes.Black, New RectangleF(5, iTop, 265, 15), MyForm)
            iTop += 15
        End If
        If Users_ACC_T_Users_Header(2) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), MyFont, Brushes.Black, New RectangleF(5, iTop, 265, 15), MyForm)
            iTop += 15
        End If
        If Users_ACC_T_Users_Header(3) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), MyFont, Brushes.Black, New RectangleF(5, iTop, 265, 15), MyForm)
            iTop += 15
        End If
        If Users_ACC_T_Users_Header(4) <> "" Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), MyFont, Brushes.Black, New RectangleF(5, iTop, 265, 15), MyForm)
            iTop += 15
        End If
        MyForm.Alignment = StringAlignment.Far
        iTop += 10
        ' With Far alignment and right-to-left flow, the x values serve as anchor points; each
        ' payment type has its own label x so that the label sits beside the number. PayE values
        ' other than the three shown print no label.
        e.Graphics.DrawString("رقم : " & NumInv.Text, MyFont2, Brushes.Black, 30, iTop, MyForm)
        If PayE = "Cash" Then
            e.Graphics.DrawString("(نقداً)", MyFont, Brushes.Black, 220, iTop, MyForm)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(بطاقة إئتمان)", MyFont, Brushes.Black, 180, iTop, MyForm)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(على الحساب)", MyFont, Brushes.Black, 175, iTop, MyForm)
        End If
        ' A rectangle one unit high is used as a horizontal rule below the number line.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iTop + 20, 265, 1))
        MyForm.Alignment = StringAlignment.Near
        ' Account (Debit) sales print the SName box, and other sales print the Customer box.
        If PayE = "Debit" Then
            e.Graphics.DrawString("الزبون : " & SName.Text, MyFont1, Brushes.Black, New RectangleF(5, iTop + 20, 260, 30), MyForm)
        Else
            e.Graphics.DrawString("الزبون : " & Customer.Text, MyFont1, Brushes.Black, New RectangleF(5, iTop + 20, 260, 30), MyForm)
        End If
        ' Adds 50: 20 for the rule offset and 30 for the customer text box.
        iTop += 50
        ' The Note text is printed under the customer; only when it is empty is an address built
        ' from the customer's ACC_A record, looked up by SCode for Debit sales or by CCode when
        ' NCustomer is not 0.
        gStr = Note.Text
        If PayE = "Debit" And gStr = "" Then
            ' Single quotes in the code are doubled so that the value stays inside the SQL string
            ' literal.
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0)("Addr1").ToString
                ' Joins Addr1 to Addr4 and Phone3, skipping empty fields so no separator is left
                ' hanging; for example Addr1 "", Addr2 "A", Addr3 "B" gives "A / B".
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
            ' DataSet.Clear removes the rows of every table in DS, so the next lookup does not
            ' find this customer's row at index 0.
            DS.Clear()
        Else
            ' For non-Debit sales the lookup runs only when NCustomer is not 0, with the same
            ' joining rules as the Debit branch.
            If NCustomer <> 0 And gStr = "" Then
                Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr1").ToString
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
                DS.Clear()
            End If
        End If
        ' The address or note is centered in a 40-unit box, and the space is added only when there
        ' is text.
        If gStr <> "" Then
            MyForm.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, MyFont, Brushes.Black, New RectangleF(5, iTop, 265, 40), MyForm)
            iTop += 40
        End If
        ' Users_EmpChk(93) switches between a boxed table, with a rectangle around each cell, and
        ' a ruled table, with a horizontal line between rows.
        If Not Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iTop, 265, 1))
        End If
        If Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iTop, 50, 20))
        End If
        ' Column bands from the left edge are: total 5–55, unit price 55–100, quantity 100–130 and
        ' item 130–270; the header and every row use the same x values and widths.
        MyForm.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إجمالي", MyFont1, Brushes.Black, New RectangleF(5, iTop, 50, 20), MyForm)
        If Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, iTop, 45, 20))
        End If
        MyForm.Alignment = StringAlignment.Center
        e.Graphics.DrawString("إفرادي", MyFont1, Brushes.Black, New RectangleF(55, iTop, 45, 20), MyForm)
        If Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, iTop, 30, 20))
        End If
        MyForm.Alignment = StringAlignment.Center
        e.Graphics.DrawString("كمية", MyFont1, Brushes.Black, New RectangleF(100, iTop, 30, 20), MyForm)
        If Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, iTop, 140, 20))
        End If
        MyForm.Alignment = StringAlignment.Center
        e.Graphics.DrawString("الصنف", MyFont1, Brushes.Black, New RectangleF(130, iTop, 140, 20), MyForm)
        iTop += 20
        If Not Users_EmpChk(93) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iTop, 265, 1))
        End If
        With DG1
            ' Rows whose column 2 is empty are not printed (Nothing compares equal to "" in VB),
            ' but in the ruled layout they still get a rule drawn at the same height.
            For I = 0 To .RowCount - 1
                If .Item(2, I).Value <> "" Then
                    ' Unit price is based on column 12. Column 10 is subtracted as a percentage
                    ' and column 11 is added as a percentage, depending on the flags. For example,
                    ' with 100, 10 and 15: the first case gives 115, the second 90+13.5=103.5, the
                    ' third 90 and the last 100, each rounded to Users_Digits.
                    If Audit.Checked And Val(MVAT.Text) <> 0 And Not Users_Check(20) And Users_Check(5) Then
                        TColumn2Pos = Math.Round(Val(.Item(12, I).Value) + Val(.Item(12, I).Value) * Val(.Item(11, I).Value) / 100, Users_Digits)
                    ElseIf Audit.Checked And Val(MVAT.Text) <> 0 And Users_Check(20) And Users_Check(5) Then
                        TColumn2Pos = Math.Round(Val(.Item(12, I).Value) - Val(.Item(12, I).Value) * Val(.Item(10, I).Value) / 100 + (Val(.Item(12, I).Value) - Val(.Item(12, I).Value) * Val(.Item(10, I).Value) / 100) * Val(.Item(11, I).Value) / 100, Users_Digits)
                    ElseIf Users_Check(20) Then
                        TColumn2Pos = Math.Round(Val(.Item(12, I).Value) - Val(.Item(12, I).Value) * Val(.Item(10, I).Value) / 100, Users_Digits)
                    Else
                        TColumn2Pos = Math.Round(Val(.Item(12, I).Value), Users_Digits)
                    End If
                    ' The line total is column 13, with column 14 added under the same tax
                    ' condition, for example 200+30=230.
                    If Audit.Checked And Val(MVAT.Text) <> 0 And Users_Check(5) Then
                        TColumn1Pos = Math.Round(Val(.Item(13, I).Value) + Val(.Item(14, I).Value), Users_Digits)
                    Else
                        TColumn1Pos = Math.Round(Val(.Item(13, I).Value), Users_Digits)
                    End If
                    SSum = SSum + TColumn1Pos
                    SSum1 = SSum1 + Val(.Item(14, I).Value)
                    ' Users_Check(27) selects the tall layout with a second item name from Stock_A
                    ' under the first. Rows are 50 units high, or 70 units when column 15 has a
                    ' note. Otherwise rows are 30 or 50 units high.
                    If Users_Check(27) Then
                        If .Item(15, I).Value <> "" Then
                            ToLine = 70
                        Else
                            ToLine = 50
                        End If
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iTop, 50, ToLine))
                        End If
                        MyForm.Alignment = StringAlignment.Near
                        ' The Double values are converted to text implicitly, using the current
                        ' culture's number format.
                        e.Graphics.DrawString(TColumn1Pos, MyFont, Brushes.Black, New RectangleF(5, iTop, 50, ToLine), MyForm)
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, iTop, 45, ToLine))
                        End If
                        MyForm.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(TColumn2Pos, MyFont, Brushes.Black, New RectangleF(55, iTop, 45, ToLine), MyForm)
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, iTop, 30, ToLine))
                        End If
                        MyForm.Alignment = StringAlignment.Center
                        ' Users_Check(11) decides whether grid column 8 or column 9 is printed as
                        ' the quantity.
                        If Users_Check(11) Then
                            e.Graphics.DrawString(.Item(8, I).Value, MyFont1, Brushes.Black, New RectangleF(100, iTop, 30, ToLine), MyForm)
                        Else
                            e.Graphics.DrawString(.Item(9, I).Value, MyFont1, Brushes.Black, New RectangleF(100, iTop, 30, ToLine), MyForm)
                        End If
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, iTop, 140, ToLine))
                        End If
                        MyForm.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, I).Value, MyFont, Brushes.Black, New RectangleF(130, iTop, 140, 30), MyForm)
                        ' Looks up the row's item code and prints its NameE right-aligned in the
                        ' 20 units under the item name, then clears DS.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, I).Value & "", "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            MyForm.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0)("NameE").ToString, MyFont, Brushes.Black, New RectangleF(130, iTop + 30, 140, 20), MyForm)
                        End If
                        DS.Clear()
                        ' The advances add up to the height of the row box: 30 here, 20 more for a
                        ' note and 20 at the end of the row give 50 or 70.
                        iTop += 30
                        If .Item(15, I).Value <> "" Then
                            MyForm.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, I).Value, MyFont, Brushes.Black, New RectangleF(130, iTop + 20, 140, 20), MyForm)
                            iTop += 20
                        End If
                    Else
                        ' In the compact layout, 20 for a note, 10 and 20 give 30 or 50, which
                        ' matches ToLine.
                        If .Item(15, I).Value <> "" Then
                            ToLine = 50
                        Else
                            ToLine = 30
                        End If
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iTop, 50, ToLine))
                        End If
                        MyForm.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(TColumn1Pos, MyFont, Brushes.Black, New RectangleF(5, iTop, 50, ToLine), MyForm)
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(55, iTop, 45, ToLine))
                        End If
                        MyForm.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(TColumn2Pos, MyFont, Brushes.Black, New RectangleF(55, iTop, 45, ToLine), MyForm)
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(100, iTop, 30, ToLine))
                        End If
                        MyForm.Alignment = StringAlignment.Center
                        If Users_Check(11) Then
                            e.Graphics.DrawString(.Item(8, I).Value, MyFont1, Brushes.Black, New RectangleF(100, iTop, 30, ToLine), MyForm)
                        Else
                            e.Graphics.DrawString(.Item(9, I).Value, MyFont1, Brushes.Black, New RectangleF(100, iTop, 30, ToLine), MyForm)
                        End If
                        If Users_EmpChk(93) Then
                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(130, iTop, 140, ToLine))
                        End If
                        MyForm.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, I).Value, MyFont, Brushes.Black, New RectangleF(130, iTop, 140, 30), MyForm)
                        If .Item(15, I).Value <> "" Then
                            MyForm.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, I).Value, MyFont, Brushes.Black, New RectangleF(130, iTop + 30, 140, 20), MyForm)
                            iTop += 20
                        End If
                        iTop += 10
                    End If
                    iTop += 20
                End If
                ' In the ruled layout each row is closed with a line at the new iTop.
                If Not Users_EmpChk(93) Then
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iTop, 265, 1))
                End If
            Next
        End With
        MyForm.Alignment = StringAlignment.Near
        ' In VB, And binds tighter than Or, so the sum counts as tax-inclusive either when Audit
        ' is checked with Users_Check(5) or when Audit is unchecked, and only when MVAT is
        ' nonzero.
        If Audit.Checked And Val(MVAT.Text) <> 0 And Users_Check(5) Or Not Audit.Checked And Val(MVAT.Text) <> 0 Then
            e.Graphics.DrawString("المجموع شامل الضريبة", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
        ElseIf Val(MVAT.Text) <> 0 Then
            e.Graphics.DrawString("المجموع بدون الضريبة", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
        ElseIf Val(MVAT.Text) = 0 Then
            e.Graphics.DrawString("المجموع فقط", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
        End If
        e.Graphics.DrawString(Math.Round(SSum, Users_Digits), MyFont, Brushes.Black, New RectangleF(5, iTop, 60, 20), MyForm)
        ' The discount in SolH is shown with a trailing minus, then the total after it; for
        ' example 230 with a discount of 10 gives 220.
        If Val(SolH.Text) <> 0 Then
            iTop += 20
            e.Graphics.DrawString("حسم ممنوح", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
            e.Graphics.DrawString(SolH.Text & "-", MyFont, Brushes.Black, New RectangleF(5, iTop, 60, 20), MyForm)
            iTop += 20
            SSum1 = SSum - Val(SolH.Text)
            e.Graphics.DrawString("المجموع بعد الحسم", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
            e.Graphics.DrawString(Math.Round(SSum1, Users_Digits), MyFont, Brushes.Black, New RectangleF(5, iTop, 60, 20), MyForm)
        End If
        ' The next line shows the other tax view. A tax-inclusive sum has the discount and MVAT
        ' taken off (230−10−30=190). An exclusive sum has the discount taken off and MVAT added
        ' (200−10+30=220).
        If Audit.Checked And Val(MVAT.Text) <> 0 And Users_Check(5) Or Not Audit.Checked And Val(MVAT.Text) <> 0 Then
            iTop += 20
            SSum1 = SSum - Val(SolH.Text) - Val(MVAT.Text)
            e.Graphics.DrawString("المجموع بدون الضريبة", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
            e.Graphics.DrawString(Math.Round(SSum1, Users_Digits), MyFont, Brushes.Black, New RectangleF(5, iTop, 60, 20), MyForm)
        ElseIf Val(MVAT.Text) <> 0 Then
            iTop += 20
            SSum1 = SSum - Val(SolH.Text) + Val(MVAT.Text)
            e.Graphics.DrawString("المجموع شامل الضريبة", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
            e.Graphics.DrawString(Math.Round(SSum1, Users_Digits), MyFont, Brushes.Black, New RectangleF(5, iTop, 60, 20), MyForm)
        End If
        ' The tax line shows the Users_ACC_T_VAT rate in parentheses when it is nonzero, for
        ' example "(15%)", and prints MVAT exactly as typed.
        If Val(MVAT.Text) <> 0 Then
            iTop += 20
            If Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("ضريبة القيمة المضافة", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
            Else
                e.Graphics.DrawString("ضريبة القيمة المضافة (" & Users_ACC_T_VAT & "%)", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
            End If
            e.Graphics.DrawString(MVAT.Text, MyFont, Brushes.Black, New RectangleF(5, iTop, 60, 20), MyForm)
        End If
        If Val(SolOther.Text) <> 0 Then
            iTop += 20
            e.Graphics.DrawString("الإضافي", MyFont, Brushes.Black, New RectangleF(65, iTop, 205, 20), MyForm)
            e.Graphics.DrawString(SolOther.Text, MyFont, Brushes.Black, New RectangleF(5, iTop, 60, 20), MyForm)
        End If
        ' The final total is drawn at iTop+20 in a 100-wide box without advancing iTop, so the
        ' lines below it are placed as offsets from the same base.
        e.Graphics.DrawString("المجموع النهائي", MyFont3, Brushes.Black, New RectangleF(65, iTop + 20, 205, 20), MyForm)
        e.Graphics.DrawString(SolNet.Text, MyFont3, Brushes.Black, New RectangleF(5, iTop + 20, 100, 20), MyForm)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iTop + 20, 100, 20))
        ' For Debit sales the cash, credit, on-account and remainder lines fall at base+40, +60,
        ' +80 and +100. After the two advances of 20, the closing rule at iTop+80 lands at
        ' base+120. For other sales, received and remainder amounts (from tColor and tMensure) sit
        ' at +40 and +60, and the rule sits at +80.
        If PayE = "Debit" Then
            e.Graphics.DrawString("المقبوض (نقداً)", MyFont1, Brushes.Black, New RectangleF(65, iTop + 40, 205, 20), MyForm)
            e.Graphics.DrawString(PCash, MyFont1, Brushes.Black, New RectangleF(5, iTop + 40, 60, 20), MyForm)
            iTop += 20
            e.Graphics.DrawString("المقبوض (بطاقة إئتمان)", MyFont1, Brushes.Black, New RectangleF(65, iTop + 40, 205, 20), MyForm)
            e.Graphics.DrawString(PCredit, MyFont1, Brushes.Black, New RectangleF(5, iTop + 40, 60, 20), MyForm)
            e.Graphics.DrawString("على الحساب", MyFont1, Brushes.Black, New RectangleF(65, iTop + 60, 205, 20), MyForm)
            e.Graphics.DrawString(PDebit, MyFont1, Brushes.Black, New RectangleF(5, iTop + 60, 60, 20), MyForm)
            e.Graphics.DrawString("الباقي", MyFont1, Brushes.Black, New RectangleF(65, iTop + 80, 205, 20), MyForm)
            e.Graphics.DrawString(tMensure, MyFont1, Brushes.Black, New RectangleF(5, iTop + 80, 60, 20), MyForm)
            iTop += 20
        Else
            e.Graphics.DrawString("المقبوض", MyFont1, Brushes.Black, New RectangleF(65, iTop + 40, 205, 20), MyForm)
            e.Graphics.DrawString(tColor, MyFont1, Brushes.Black, New RectangleF(5, iTop + 40, 60, 20), MyForm)
            e.Graphics.DrawString("الباقي", MyFont1, Brushes.Black, New RectangleF(65, iTop + 60, 205, 20), MyForm)
            e.Graphics.DrawString(tMensure, MyFont1, Brushes.Black, New RectangleF(5, iTop + 60, 60, 20), MyForm)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, iTop + 80, 265, 1))
        ' Each printed page increments CPay and saves it to the Stock_F row numbered NumRec, so
        ' the first print of a saved record shows 1. Nothing is saved when NumRec is 0 or CPay is
        ' −1.
        If NumRec <> 0 And CPay <> -1 Then
            CPay += 1
            Call Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        MyForm.Alignment = StringAlignment.Near
        ' When Send is False, the copy count is printed with a request prefix; otherwise only the
        ' count is printed.
        If Not Send Then
            e.Graphics.DrawString("طلب " & CPay & " نسخة", MyFont1, Brushes.Black, New RectangleF(5, iTop + 80, 265, 20), MyForm)
        Else
            e.Graphics.DrawString(CPay & " نسخة", MyFont1, Brushes.Black, New RectangleF(5, iTop + 80, 265, 20), MyForm)
        End If
        MyForm.Alignment = StringAlignment.Center
        ' The print time is taken from the clock at the moment the page is drawn, followed by the
        ' salesman's name when one is set.
        If SalesMan.Text <> "" Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, MyFont1, Brushes.Black, New RectangleF(5, iTop + 100, 265, 20), MyForm)
        ' Adds 140 to move past the copy line and the timestamp, which sit at +80 and +100, before
        ' the footer.
        iTop += 140
        MyForm.Alignment = StringAlignment.Center
        ' Up to five footer lines are printed, each 15 units high; empty lines are skipped without
        ' leaving a gap.
        For I6 = 0 To 4
            If Users_ACC_T_Users_Footer(I6) <> "" Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(I6), MyFont, Brushes.Black, New RectangleF(5, iTop, 265, 15), MyForm)
                iTop += 15
            End If
        Next
        e.HasMorePages = False
        ' The fonts and the StringFormat are created on every call, so they are disposed here to
        ' release their GDI resources.
        MyFont.Dispose()
        MyFont1.Dispose()
        MyFont2.Dispose()
        MyFont3.Dispose()
        MyForm.Dispose()
    End Sub
End Class
