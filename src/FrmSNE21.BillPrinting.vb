' Prints a narrow receipt for FrmSNE21 in a single PrintPage callback, laid out in a column 265
' units wide starting at x = 5. The layout runs top to bottom: an optional logo or header lines,
' the invoice number with a payment tag, the customer, an address built from ACC_A, then a
' four-column item table (Description 5–145, Qty 145–175, Price 175–220, Amount 220–270). After
' the table come the totals, the payment lines, a copy label, a date line and the footer lines.
' The vertical position is kept in the class-level I, advanced after each block. gStr and DS are
' also class state, reused here for the address text and the database lookups. Each run also
' increments CPay and stores it in Stock_F before the copy label is drawn.
Imports System.IO
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing
Partial Public Class FrmSNE21
    Inherits Form

    ''' <summary>
    ''' Draws the whole receipt in one call and ends with HasMorePages = False, so anything
    ''' positioned below the printable area is not printed.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' T holds the height of the current item row's cell boxes; Db1 accumulates the line
        ' amounts that become the first total.
        Dim NetAmount As Double, Tot As Double, FontS As Font, FontB As Font, FontT As Font, FontM As Font, RectF As RectangleF, Rec As Rectangle, T As Integer, sf As StringFormat
        Dim Db1 As Double = 0, DG As DataGridView, Db2 As Double = 0
        T = 0
        ' All four fonts and the StringFormat are created on each call and disposed at the end of
        ' the handler.
        FontS = New Font("Tahoma", 8)
        FontB = New Font("Tahoma", 8, FontStyle.Bold)
        FontT = New Font("Tahoma", 14, FontStyle.Bold)
        FontM = New Font("Tahoma", 10, FontStyle.Bold)
        ' One StringFormat is shared by every string drawn here, so its Alignment is set again
        ' before each draw that needs a different one.
        sf = New StringFormat()
        sf.Alignment = StringAlignment.Center
        sf.LineAlignment = StringAlignment.Center
        sf.Trimming = StringTrimming.EllipsisCharacter
        ' With a logo drawn at (70, 5) in a 135 by 100 box, text starts at I = 110; without one it
        ' starts at 10. Using releases the image file once it is drawn.
        If File.Exists(Application.StartupPath & "\Logo.Png") = True Then
            Using LogoImage As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImage, 70, 5, 135, 100)
            End Using
            I = 110
        Else
            I = 10
        End If
        ' J serves both as the item row index and, later, as the footer line index.
        Dim J As Integer
        sf.Alignment = StringAlignment.Center
        If Not MdlConnection.Users_ACC_T_Users_Header(0) = "" And I = 10 Then
            e.Graphics.DrawString(MdlConnection.Users_ACC_T_Users_Header(0), FontT, Brushes.Black, New RectangleF(5, I, 265, 20), sf)
            I = I + 20
        End If
        If Not MdlConnection.Users_ACC_T_Users_Header(1) = "" Then
            e.Graphics.DrawString(MdlConnection.Users_ACC_T_Users_Header(1), FontS, Brushes.Black, New RectangleF(5, I, 265, 15), sf)
            I = I + 15
        End If
        If Not MdlConnection.Users_ACC_T_Users_Header(2) = "" Then
            e.Graphics.DrawString(MdlConnection.Users_ACC_T_Users_Header(2), FontS, Brushes.Black, New RectangleF(5, I, 265, 15), sf)
            I = I + 15
        End If
        If Not MdlConnection.Users_ACC_T_Users_Header(3) = "" Then
            e.Graphics.DrawString(MdlConnection.Users_ACC_T_Users_Header(3), FontS, Brushes.Black, New RectangleF(5, I, 265, 15), sf)
            I = I + 15
        End If
        If Not MdlConnection.Users_ACC_T_Users_Header(4) = "" Then
            e.Graphics.DrawString(MdlConnection.Users_ACC_T_Users_Header(4), FontS, Brushes.Black, New RectangleF(5, I, 265, 15), sf)
            I = I + 15
        End If
        sf.Alignment = StringAlignment.Near
        ' Leaves a 10-unit gap before the number line.
        I = I + 10
        e.Graphics.DrawString("No : " & NumInv.Text, FontT, Brushes.Black, 20, I, sf)
        ' "Cash" prints (CASH), "Credit" prints (CREDIT CARD) and "Debit" prints (CREDIT); any
        ' other PayE value prints no tag.
        If PayE = "Cash" Then
            e.Graphics.DrawString("(CASH)", FontS, Brushes.Black, 220, I, sf)
        ElseIf PayE = "Credit" Then
            e.Graphics.DrawString("(CREDIT CARD)", FontS, Brushes.Black, 180, I, sf)
        ElseIf PayE = "Debit" Then
            e.Graphics.DrawString("(CREDIT)", FontS, Brushes.Black, 200, I, sf)
        End If
        ' A rectangle one unit high serves as a horizontal rule, here 20 below the number line.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I + 20, 265, 1))
        If PayE = "Debit" Then
            e.Graphics.DrawString("Customer : " & SName.Text, FontB, Brushes.Black, New RectangleF(5, I + 20, 260, 30), sf)
        Else
            e.Graphics.DrawString("Customer : " & Customer.Text, FontB, Brushes.Black, New RectangleF(5, I + 20, 260, 30), sf)
        End If
        ' Advances 50: 20 for the number line plus the 30-high customer box.
        I = I + 50
        ' A non-empty Note is printed as is; only when it is empty is the address built from
        ' ACC_A, using SCode for "Debit" and otherwise CCode when NCustomer is non-zero.
        gStr = Note.Text
        If PayE = "Debit" And gStr = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                ' Addr1, Addr2, Addr3, Addr4 and Phone3 are joined with " / ", skipping empty
                ' fields and never starting with a separator: empty Addr1, Addr2 "A" and Phone3
                ' "B" give "A / B".
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
                If Not gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString = "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
                ElseIf gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString = "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
                End If
                If Not gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString = "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                ElseIf gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString = "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                End If
                If Not gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString = "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                ElseIf gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString = "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                End If
                If Not gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString = "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                ElseIf gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString = "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                End If
            End If
            ' DS is cleared after the lookup so the next Read_To_DataSet into ACC_A starts with no
            ' rows.
            DS.Clear()
        ElseIf Not NCustomer = 0 And gStr = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode, "'", "''") & "'", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                gStr = DS.Tables("ACC_A").Rows(0).Item("Addr1").ToString
                If Not gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString = "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
                ElseIf gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString = "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr2").ToString
                End If
                If Not gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString = "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                ElseIf gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString = "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr3").ToString
                End If
                If Not gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString = "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                ElseIf gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString = "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Addr4").ToString
                End If
                If Not gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString = "" Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                ElseIf gStr = "" And Not DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString = "" Then
                    gStr = DS.Tables("ACC_A").Rows(0).Item("Phone3").ToString
                End If
            End If
            DS.Clear()
        End If
        If Not gStr = "" Then
            sf.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, FontS, Brushes.Black, New RectangleF(5, I, 265, 40), sf)
            I = I + 40
        End If

        ' Users_EmpChk(93) picks the table style: True draws a box around each cell, False draws
        ' horizontal rules above and below the header and after each row.
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I, 265, 1))
        End If
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I, 140, 20))
        End If
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Description", FontB, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, I, 30, 20))
        End If
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", FontB, Brushes.Black, New RectangleF(145, I, 30, 20), sf)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, I, 45, 20))
        End If
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", FontB, Brushes.Black, New RectangleF(175, I, 45, 20), sf)
        If Users_EmpChk(93) = True Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, I, 50, 20))
        End If
        sf.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", FontB, Brushes.Black, New RectangleF(220, I, 50, 20), sf)
        I = I + 20
        If Users_EmpChk(93) = False Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I, 265, 1))
        End If
        DG = DG1
        With DG
            For J = 0 To .RowCount - 1
                ' Rows whose column 2 is empty print nothing and do not advance I, so the rule
                ' drawn after them lands at the same height.
                If .Item(2, J).Value <> "" Then
                    ' The Price value has four cases. Taking price 100 with column 10 = 10 and
                    ' column 11 = 15: with Audit, non-zero MVAT and Users_Check(5), it is 115 when
                    ' Users_Check(20) is False and 90 + 13.5 = 103.5 when it is True. Otherwise
                    ' Users_Check(20) alone gives 90, and the last case gives 100.
                    If Audit.Checked = True And Not Val(MVAT.Text) = 0 And Not MdlConnection.Users_Check(20) And MdlConnection.Users_Check(5) = True Then
                        Tot = Math.Round(Val(.Item(12, J).Value) + Val(.Item(12, J).Value) * Val(.Item(11, J).Value) / 100, MdlConnection.Users_Digits)
                    ElseIf Audit.Checked = True And Not Val(MVAT.Text) = 0 And MdlConnection.Users_Check(20) And MdlConnection.Users_Check(5) = True Then
                        Tot = Math.Round(Val(.Item(12, J).Value) - Val(.Item(12, J).Value) * Val(.Item(10, J).Value) / 100 + (Val(.Item(12, J).Value) - Val(.Item(12, J).Value) * Val(.Item(10, J).Value) / 100) * Val(.Item(11, J).Value) / 100, MdlConnection.Users_Digits)
                    ElseIf MdlConnection.Users_Check(20) Then
                        Tot = Math.Round(Val(.Item(12, J).Value) - Val(.Item(12, J).Value) * Val(.Item(10, J).Value) / 100, MdlConnection.Users_Digits)
                    Else
                        Tot = Math.Round(Val(.Item(12, J).Value), MdlConnection.Users_Digits)
                    End If
                    ' Amount adds column 14 to column 13 only under the same Audit, MVAT and
                    ' Users_Check(5) condition; Db1 sums this printed amount.
                    If Audit.Checked = True And Not Val(MVAT.Text) = 0 And MdlConnection.Users_Check(5) = True Then
                        NetAmount = Math.Round(Val(.Item(13, J).Value) + Val(.Item(14, J).Value), MdlConnection.Users_Digits)
                    Else
                        NetAmount = Math.Round(Val(.Item(13, J).Value), MdlConnection.Users_Digits)
                    End If
                    Db1 = Db1 + NetAmount
                    Db2 = Db2 + Val(.Item(14, J).Value)
                    ' When Users_Check(27) is True each row reserves 50 units (70 with a note in
                    ' column 15) so that a second description line from Stock_A fits; otherwise
                    ' rows take 30, or 50 with a note.
                    If MdlConnection.Users_Check(27) = True Then
                        If .Item(15, J).Value <> "" Then
                            T = 70
                        Else
                            T = 50
                        End If
                        If Users_EmpChk(93) = True Then

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I, 140, T))

                        End If
                        sf.Alignment = StringAlignment.Near
                        ' The description box is 30 high whatever T is, so long text is cut with
                        ' an ellipsis by the shared StringFormat.
                        e.Graphics.DrawString(.Item(3, J).Value, FontS, Brushes.Black, New RectangleF(5, I, 140, 30), sf)

                        If Users_EmpChk(93) = True Then

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, I, 30, T))

                        End If
                        sf.Alignment = StringAlignment.Center
                        ' Qty comes from column 8 when Users_Check(11) is True, else from column
                        ' 9.
                        If MdlConnection.Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, J).Value, FontB, Brushes.Black, New RectangleF(145, I, 30, T), sf)
                        Else
                            e.Graphics.DrawString(.Item(9, J).Value, FontB, Brushes.Black, New RectangleF(145, I, 30, T), sf)
                        End If
                        If Users_EmpChk(93) = True Then

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, I, 45, T))

                        End If
                        sf.Alignment = StringAlignment.Far
                        ' Prices and amounts print with exactly two decimals, whatever
                        ' Users_Digits rounding was used.
                        e.Graphics.DrawString(Format(Tot, "0.00"), FontS, Brushes.Black, New RectangleF(175, I, 45, T), sf)
                        If Users_EmpChk(93) = True Then

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, I, 50, T))

                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(NetAmount, "0.00"), FontS, Brushes.Black, New RectangleF(220, I, 50, T), sf)
                        ' Each printed row triggers its own Stock_A query by the code in column 2,
                        ' and the NameE text is drawn right-aligned under the description.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, J).Value), "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            sf.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0).Item("NameE").ToString, FontS, Brushes.Black, New RectangleF(5, I + 30, 140, 20), sf)
                        End If
                        DS.Clear()
                        ' The row advance matches T: in this branch 30, plus 20 for a note, plus
                        ' 20 after the branch gives 50 or 70; in the other branch 10 + 20, plus 20
                        ' for a note, gives 30 or 50.
                        I = I + 30
                        If .Item(15, J).Value <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, J).Value, FontS, Brushes.Black, New RectangleF(5, I + 20, 140, 20), sf)
                            I = I + 20
                        End If
                    Else
                        If .Item(15, J).Value <> "" Then
                            T = 50
                        Else
                            T = 30
                        End If
                        If Users_EmpChk(93) = True Then

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I, 140, T))

                        End If
                        sf.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, J).Value, FontS, Brushes.Black, New RectangleF(5, I, 140, 30), sf)

                        If Users_EmpChk(93) = True Then

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, I, 30, T))

                        End If
                        sf.Alignment = StringAlignment.Center
                        If MdlConnection.Users_Check(11) = True Then
                            e.Graphics.DrawString(.Item(8, J).Value, FontB, Brushes.Black, New RectangleF(145, I, 30, T), sf)
                        Else
                            e.Graphics.DrawString(.Item(9, J).Value, FontB, Brushes.Black, New RectangleF(145, I, 30, T), sf)
                        End If
                        If Users_EmpChk(93) = True Then

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, I, 45, T))

                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(Tot, "0.00"), FontS, Brushes.Black, New RectangleF(175, I, 45, T), sf)
                        If Users_EmpChk(93) = True Then

                            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, I, 50, T))

                        End If
                        sf.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(NetAmount, "0.00"), FontS, Brushes.Black, New RectangleF(220, I, 50, T), sf)
                        If .Item(15, J).Value <> "" Then
                            sf.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, J).Value, FontS, Brushes.Black, New RectangleF(5, I + 30, 140, 20), sf)
                            I = I + 20
                        End If
                        I = I + 10
                    End If
                    I = I + 20
                End If
                If Users_EmpChk(93) = False Then
                    e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I, 265, 1))
                End If
            Next
        End With
        DG = Nothing
        sf.Alignment = StringAlignment.Near
        ' And binds tighter than Or, so this reads as (Audit and non-zero MVAT and Users_Check(5))
        ' or (not Audit and non-zero MVAT).
        If Audit.Checked = True And Not Val(MVAT.Text) = 0 And MdlConnection.Users_Check(5) = True Or Not Audit.Checked = True And Not Val(MVAT.Text) = 0 Then
            e.Graphics.DrawString("Total Including VAT", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
        ElseIf Not Val(MVAT.Text) = 0 Then
            e.Graphics.DrawString("Total Without VAT", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
        ElseIf Val(MVAT.Text) = 0 Then
            e.Graphics.DrawString("Sub Total", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
        End If
        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Db1, "0.00"), FontS, Brushes.Black, New RectangleF(145, I, 125, 20), sf)
        ' The discount lines print only for a non-zero SolH: Db1 of 500 with SolH 20 shows 20.00-
        ' and then 480.00.
        If Not Val(SolH.Text) = 0 Then
            I = I + 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Discount", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolH.Text), "0.00") & "-", FontS, Brushes.Black, New RectangleF(145, I, 125, 20), sf)
            I = I + 20
            Db2 = Db1 - Val(SolH.Text)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total After Discount", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Db2, "0.00"), FontS, Brushes.Black, New RectangleF(145, I, 125, 20), sf)
        End If
        ' Under the same condition the next line backs VAT out: 500 − 20 − 60 = 420 is labelled
        ' Without VAT. Otherwise a non-zero MVAT is added instead: 500 − 20 + 60 = 540 is labelled
        ' Including VAT.
        If Audit.Checked = True And Not Val(MVAT.Text) = 0 And Users_Check(5) = True Or Not Audit.Checked = True And Not Val(MVAT.Text) = 0 Then
            I = I + 20
            Db2 = Db1 - Val(SolH.Text) - Val(MVAT.Text)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total Without VAT", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Db2, "0.00"), FontS, Brushes.Black, New RectangleF(145, I, 125, 20), sf)
        ElseIf Not Val(MVAT.Text) = 0 Then
            I = I + 20
            Db2 = Db1 - Val(SolH.Text) + Val(MVAT.Text)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Total Including VAT", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Db2, "0.00"), FontS, Brushes.Black, New RectangleF(145, I, 125, 20), sf)
        End If
        If Not Val(MVAT.Text) = 0 Then
            I = I + 20
            sf.Alignment = StringAlignment.Near
            ' The rate is shown in the label only when Users_ACC_T_VAT is non-zero.
            If MdlConnection.Users_ACC_T_VAT = 0 Then
                e.Graphics.DrawString("VAT", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
            Else
                e.Graphics.DrawString("VAT (" & MdlConnection.Users_ACC_T_VAT & "%)", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
            End If
            gStr = Format(Val(MVAT.Text), "0.00")
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(gStr, FontS, Brushes.Black, New RectangleF(145, I, 125, 20), sf)

        End If
        If Not Val(SolOther.Text) = 0 Then
            I = I + 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Extra", FontS, Brushes.Black, New RectangleF(5, I, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), FontS, Brushes.Black, New RectangleF(145, I, 125, 20), sf)
        End If
        sf.Alignment = StringAlignment.Near
        ' The grand total is SolNet as formatted, not recomputed from Db1, and is boxed in the
        ' medium bold font.
        e.Graphics.DrawString("Total Amount", FontM, Brushes.Black, New RectangleF(5, I + 20, 140, 20), sf)
        sf.Alignment = StringAlignment.Far
        e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), FontM, Brushes.Black, New RectangleF(145, I + 20, 125, 20), sf)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, I + 20, 125, 20))
        If PayE = "Debit" Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Cash Payment", FontB, Brushes.Black, New RectangleF(5, I + 40, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCash, "0.00"), FontB, Brushes.Black, New RectangleF(145, I + 40, 125, 20), sf)
            I = I + 20
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Credit Card Payment", FontB, Brushes.Black, New RectangleF(5, I + 40, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PCredit, "0.00"), FontB, Brushes.Black, New RectangleF(145, I + 40, 125, 20), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("On Account", FontB, Brushes.Black, New RectangleF(5, I + 60, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(PDebit, "0.00"), FontB, Brushes.Black, New RectangleF(145, I + 60, 125, 20), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FontB, Brushes.Black, New RectangleF(5, I + 80, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(MdlConnection.tMensure), "0.00"), FontB, Brushes.Black, New RectangleF(145, I + 80, 125, 20), sf)
            I = I + 20
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Payment", FontB, Brushes.Black, New RectangleF(5, I + 40, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(MdlConnection.tColor), "0.00"), FontB, Brushes.Black, New RectangleF(145, I + 40, 125, 20), sf)
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Change", FontB, Brushes.Black, New RectangleF(5, I + 60, 140, 20), sf)
            sf.Alignment = StringAlignment.Far
            e.Graphics.DrawString(Format(Val(MdlConnection.tMensure), "0.00"), FontB, Brushes.Black, New RectangleF(145, I + 60, 125, 20), sf)
        End If
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, I + 80, 265, 1))
        ' NumRec = 0 or CPay = −1 skips counting. Otherwise each run of this handler adds one to
        ' CPay and writes it to Stock_F before the label shows it.
        If Not NumRec = 0 And Not CPay = -1 Then
            CPay = CPay + 1
            Data_UpDate("Stock_F", "[CPay] = " & CPay, " Where [Number] = " & NumRec)
        End If
        If Send = False Then
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString("Order " & CPay & " Copy", FontB, Brushes.Black, New RectangleF(5, I + 80, 265, 20), sf)
        Else
            sf.Alignment = StringAlignment.Near
            e.Graphics.DrawString(CPay & " Copy", FontB, Brushes.Black, New RectangleF(5, I + 80, 265, 20), sf)
        End If
        sf.Alignment = StringAlignment.Center

        ' With a salesman the line reads date, space, time, " - ", name; otherwise it is just the
        ' date and time.
        If Not SalesMan.Text = "" Then
            Dim StrName(4) As String
            StrName(0) = Now.ToShortDateString
            StrName(1) = " "
            StrName(2) = Now.ToShortTimeString
            StrName(3) = " - "
            StrName(4) = SalesMan.Text
            gStr = String.Concat(StrName)
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If
        e.Graphics.DrawString(gStr, FontB, Brushes.Black, New RectangleF(5, I + 100, 265, 20), sf)
        ' Skips 140 past the payment block before the footer; each non-empty footer line among the
        ' five takes 15 units, and empty ones take no space.
        I = I + 140
        sf.Alignment = StringAlignment.Center
        For J = 0 To 4
            If Not MdlConnection.Users_ACC_T_Users_Footer(J) = "" Then
                e.Graphics.DrawString(MdlConnection.Users_ACC_T_Users_Footer(J), FontS, Brushes.Black, New RectangleF(5, I, 265, 15), sf)
                I = I + 15
            End If
        Next
        e.HasMorePages = False
        ' Only objects created in this handler are disposed; Brushes.Black and Pens.Black are
        ' shared system objects and are left alone.
        FontS.Dispose() : FontB.Dispose() : FontT.Dispose() : FontM.Dispose() : sf.Dispose()

    End Sub

End Class
