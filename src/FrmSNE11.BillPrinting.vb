' Draws a single-page sales invoice receipt in a column about 265 units wide: logo or header
' lines, invoice number and customer, an address line, one block per filled grid row, the totals
' and VAT lines, payment, balance, a timestamp and footer lines. The form-level i acts as a
' running vertical cursor that each block reads and advances, and y sets the height of the current
' row's cells. Lookups go through Read_To_DataSet into DS, which is cleared after each use so the
' next query sees only its own rows.
Imports System.IO
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Paints the whole receipt in one call; every position is computed from i, so inserting or
    ''' resizing a block means adjusting every later increment of i as well.
    ''' </summary>
    Private Sub PrintPageHandler2(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' tot is printed in the Price column and vat in the Amount column; Tot1 sums the vat
        ' values, not tot.
        Dim tot As Double
        Dim vat As Double
        Dim y As Integer
        Dim Tot1 As Double = 0
        y = 0
        Dim AfterDisc As Double = 0
        Dim F1 As New Font("Tahoma", 8)
        Dim FB2 As New Font("Tahoma", 8, FontStyle.Bold)
        Dim FBL As New Font("Tahoma", 14, FontStyle.Bold)
        Dim FB As New Font("Tahoma", 10, FontStyle.Bold)
        Dim centerFormat As New StringFormat
        centerFormat.Alignment = StringAlignment.Center
        centerFormat.LineAlignment = StringAlignment.Center
        centerFormat.Trimming = StringTrimming.EllipsisCharacter
        ' With a logo, i starts at 110, just below the 100-high image drawn at y 5; otherwise it
        ' starts at 10.
        If (File.Exists(Application.StartupPath & "\Logo.Png") = True) Then
            ' The Using block disposes the image once it has been drawn instead of keeping it for
            ' the life of the page.
            Using LogoImg As Image = Image.FromFile(Application.StartupPath & "\Logo.Png")
                e.Graphics.DrawImage(LogoImg, 70, 5, 135, 100) : i = 110
            End Using
        Else
            i = 10
        End If
        centerFormat.Alignment = StringAlignment.Center
        ' The large first header line is printed only when no logo was drawn, which the i = 10
        ' test detects.
        If (Users_ACC_T_Users_Header(0) <> "" And i = 10) Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(0), FBL, Brushes.Black, New RectangleF(5, i, 265, 20), centerFormat)
            i = i + 20
        End If
        If (Users_ACC_T_Users_Header(1) <> "") Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(1), F1, Brushes.Black, New RectangleF(5, i, 265, 15), centerFormat)
            i = i + 15
        End If
        If (Users_ACC_T_Users_Header(2) <> "") Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(2), F1, Brushes.Black, New RectangleF(5, i, 265, 15), centerFormat)
            i = i + 15
        End If
        If (Users_ACC_T_Users_Header(3) <> "") Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(3), F1, Brushes.Black, New RectangleF(5, i, 265, 15), centerFormat)
            i = i + 15
        End If
        If (Users_ACC_T_Users_Header(4) <> "") Then
            e.Graphics.DrawString(Users_ACC_T_Users_Header(4), F1, Brushes.Black, New RectangleF(5, i, 265, 15), centerFormat)
            i = i + 15
        End If
        e.Graphics.DrawString("Sales Invoice", FB, Brushes.Black, New RectangleF(5, i, 265, 15), centerFormat) : i = i + 15
        centerFormat.Alignment = StringAlignment.Near : i = i + 10
        e.Graphics.DrawString("No : " & NumInv.Text, FBL, Brushes.Black, 20, i, centerFormat)
        ' A rectangle one unit high is how horizontal rules are drawn throughout.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 20, 265, 1))
        e.Graphics.DrawString("Customer : " & SName.Text, FB2, Brushes.Black, New RectangleF(5, i + 20, 260, 30), centerFormat)
        ' The 50 covers the 20 units of the number line and the 30-high customer box.
        i = i + 50
        ' The Note text is used as the address line when filled; otherwise it is built from the
        ' customer's ACC_A row: Addr1 to Addr4 and Phone3 are joined with " / ", with empty parts
        ' skipped, so "A", "", "C", "", "P" gives "A / C / P".
        gStr = Note.Text : If (gStr = "") Then
            ' Single quotes in the code are doubled so they stay inside the SQL string literal.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SCode.Text.Replace("'", "''") & "'", "ACC_A", DS) : If (DS.Tables("ACC_A").Rows.Count > 0) Then
                gStr = DS.Tables("ACC_A").Rows(0)("Addr1").ToString : If (gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr2").ToString <> "") Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr2").ToString
                ElseIf (gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr2").ToString <> "") Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr2").ToString
                End If : If (gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr3").ToString <> "") Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                ElseIf (gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr3").ToString <> "") Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr3").ToString
                End If : If (gStr <> "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "") Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                ElseIf (gStr = "" And DS.Tables("ACC_A").Rows(0)("Addr4").ToString <> "") Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Addr4").ToString
                End If
                If (gStr <> "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "") Then
                    gStr = gStr & " / " & DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                ElseIf (gStr = "" And DS.Tables("ACC_A").Rows(0)("Phone3").ToString <> "") Then
                    gStr = DS.Tables("ACC_A").Rows(0)("Phone3").ToString
                End If
            End If : DS.Clear()
        End If : If (gStr <> "") Then
            centerFormat.Alignment = StringAlignment.Center
            e.Graphics.DrawString(gStr, F1, Brushes.Black, New RectangleF(5, i, 265, 40), centerFormat)
            i = i + 40
        End If
        ' Users_EmpChk(93) picks the table style: True draws a box around every cell, False draws
        ' only horizontal rules between rows.
        If (Users_EmpChk(93) = False) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        If (Users_EmpChk(93) = True) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, 20))
        End If
        centerFormat.Alignment = StringAlignment.Center
        ' The column bands are Description 5–145, Qty 145–175, Price 175–220 and Amount 220–270,
        ' and every item row reuses them.
        e.Graphics.DrawString("Description", FB2, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
        If (Users_EmpChk(93) = True) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, 20))
        End If
        centerFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Qty", FB2, Brushes.Black, New RectangleF(145, i, 30, 20), centerFormat)
        If (Users_EmpChk(93) = True) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, 20))
        End If
        centerFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Price", FB2, Brushes.Black, New RectangleF(175, i, 45, 20), centerFormat)
        If (Users_EmpChk(93) = True) Then
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, 20))
        End If
        centerFormat.Alignment = StringAlignment.Center
        e.Graphics.DrawString("Amount", FB2, Brushes.Black, New RectangleF(220, i, 50, 20), centerFormat) : i = i + 20
        If (Users_EmpChk(93) = False) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
        With DG
            ' Only rows with a non-empty column 2 are printed, but the rule after the End If runs
            ' for every row; blank rows don't move i, so their rules fall on the same line.
            For iR As Integer = 0 To .RowCount - 1
                If (.Item(2, iR).Value <> "") Then
                    ' Price: with Audit, VAT and Users_Check(5), column 11 is added as a
                    ' percentage, e.g. 100 at 15 gives 115; with Users_Check(20) the column-10
                    ' percentage is taken off first, so 100 with 10 and 15 gives 90 + 13.5 =
                    ' 103.5; Users_Check(20) alone gives 90, and otherwise column 12 is printed
                    ' unchanged.
                    If (Audit.Checked = True And MVAT <> 0 And Users_Check(20) = False And Users_Check(5) = True) Then
                        tot = Math.Round(Val(.Item(12, iR).Value) + Val(.Item(12, iR).Value) * Val(.Item(11, iR).Value) / 100, Users_Digits)
                    ElseIf (Audit.Checked = True And MVAT <> 0 And Users_Check(20) = True And Users_Check(5) = True) Then
                        tot = Math.Round(Val(.Item(12, iR).Value) - Val(.Item(12, iR).Value) * Val(.Item(10, iR).Value) / 100 + (Val(.Item(12, iR).Value) - Val(.Item(12, iR).Value) * Val(.Item(10, iR).Value) / 100) * Val(.Item(11, iR).Value) / 100, Users_Digits)
                    ElseIf (Users_Check(20) = True) Then
                        tot = Math.Round(Val(.Item(12, iR).Value) - Val(.Item(12, iR).Value) * Val(.Item(10, iR).Value) / 100, Users_Digits)
                    Else
                        tot = Math.Round(Val(.Item(12, iR).Value), Users_Digits)
                    End If
                    ' Amount is column 13, plus column 14 under the same Audit, VAT and
                    ' Users_Check(5) condition; Val treats non-numeric cells as 0.
                    If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True) Then
                        vat = Math.Round(Val(.Item(13, iR).Value) + Val(.Item(14, iR).Value), Users_Digits)
                    Else
                        vat = Math.Round(Val(.Item(13, iR).Value), Users_Digits)
                    End If
                    Tot1 = Tot1 + vat : AfterDisc = AfterDisc + Val(.Item(14, iR).Value)
                    ' With Users_Check(27), a second description line shows the item's NameE from
                    ' Stock_A, so cells are 50 high, or 70 with a note in column 15, against 30
                    ' and 50 without it.
                    If (Users_Check(27) = True) Then
                        If (.Item(15, iR).Value <> "") Then
                            y = 70
                        Else
                            y = 50
                        End If : If (Users_EmpChk(93) = True) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, y))
                        centerFormat.Alignment = StringAlignment.Near
                        ' The first description line always gets a 30-high band, while the other
                        ' columns fill the full cell height y.
                        e.Graphics.DrawString(.Item(3, iR).Value, F1, Brushes.Black, New RectangleF(5, i, 140, 30), centerFormat) : If (Users_EmpChk(93) = True) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, y))
                        centerFormat.Alignment = StringAlignment.Center
                        ' Users_Check(11) decides whether the Qty column shows grid column 8 or
                        ' column 9.
                        If (Users_Check(11) = True) Then
                            e.Graphics.DrawString(.Item(8, iR).Value, FB2, Brushes.Black, New RectangleF(145, i, 30, y), centerFormat)
                        Else
                            e.Graphics.DrawString(.Item(9, iR).Value, FB2, Brushes.Black, New RectangleF(145, i, 30, y), centerFormat)
                        End If : If (Users_EmpChk(93) = True) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, y))
                        centerFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(tot, "0.00"), F1, Brushes.Black, New RectangleF(175, i, 45, y), centerFormat) : If (Users_EmpChk(93) = True) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, y))
                        centerFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(vat, "0.00"), F1, Brushes.Black, New RectangleF(220, i, 50, y), centerFormat)
                        ' Each printed row runs its own Stock_A query by item code, and DS is
                        ' cleared right after it.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & .Item(2, iR).Value.ToString.Replace("'", "''") & "'", "Stock_A", DS)
                        If (DS.Tables("Stock_A").Rows.Count > 0) Then
                            centerFormat.Alignment = StringAlignment.Far
                            e.Graphics.DrawString(DS.Tables("Stock_A").Rows(0)("NameE").ToString, F1, Brushes.Black, New RectangleF(5, i + 30, 140, 20), centerFormat)
                        End If
                        ' i advances here to match y: 30, plus 20 for a note, plus the 20 at the
                        ' end of the row gives 50 or 70; the other branch gives 20 for a note,
                        ' plus 10, plus 20, which is 30 or 50.
                        DS.Clear() : i = i + 30
                        If (.Item(15, iR).Value <> "") Then
                            centerFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, iR).Value, F1, Brushes.Black, New RectangleF(5, i + 20, 140, 20), centerFormat) : i = i + 20
                        End If
                    Else
                        If (.Item(15, iR).Value <> "") Then
                            y = 50
                        Else
                            y = 30
                        End If
                        If (Users_EmpChk(93) = True) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 140, y))
                        centerFormat.Alignment = StringAlignment.Near
                        e.Graphics.DrawString(.Item(3, iR).Value, F1, Brushes.Black, New RectangleF(5, i, 140, 30), centerFormat) : If (Users_EmpChk(93) = True) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i, 30, y))
                        centerFormat.Alignment = StringAlignment.Center
                        If (Users_Check(11) = True) Then
                            e.Graphics.DrawString(.Item(8, iR).Value, FB2, Brushes.Black, New RectangleF(145, i, 30, y), centerFormat)
                        Else
                            e.Graphics.DrawString(.Item(9, iR).Value, FB2, Brushes.Black, New RectangleF(145, i, 30, y), centerFormat)
                        End If : If (Users_EmpChk(93) = True) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(175, i, 45, y))
                        centerFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(tot, "0.00"), F1, Brushes.Black, New RectangleF(175, i, 45, y), centerFormat) : If (Users_EmpChk(93) = True) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(220, i, 50, y))
                        centerFormat.Alignment = StringAlignment.Far
                        e.Graphics.DrawString(Format(vat, "0.00"), F1, Brushes.Black, New RectangleF(220, i, 50, y), centerFormat)
                        If (.Item(15, iR).Value <> "") Then
                            centerFormat.Alignment = StringAlignment.Near
                            e.Graphics.DrawString(.Item(15, iR).Value, F1, Brushes.Black, New RectangleF(5, i + 30, 140, 20), centerFormat) : i = i + 20
                        End If : i = i + 10
                    End If
                    i = i + 20
                End If : If (Users_EmpChk(93) = False) Then e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i, 265, 1))
            Next
        End With : centerFormat.Alignment = StringAlignment.Near
        ' And binds tighter than Or, so the label reads "Including VAT" when (Audit, VAT and
        ' Users_Check(5)) or (no Audit and VAT), "Without VAT" for any other non-zero MVAT, and
        ' "Sub Total" when MVAT is 0.
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Or (Audit.Checked = False And MVAT <> 0)) Then
            e.Graphics.DrawString("Total Including VAT", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
        ElseIf (MVAT <> 0) Then
            e.Graphics.DrawString("Total Without VAT", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
        ElseIf (MVAT = 0) Then
            e.Graphics.DrawString("Sub Total", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
        End If
        centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(Format(Tot1, "0.00"), F1, Brushes.Black, New RectangleF(145, i, 125, 20), centerFormat)
        ' A non-zero SolH adds a Discount line with a trailing minus and a total after discount,
        ' e.g. Tot1 230 with SolH 30 gives 200.
        If (Val(SolH.Text) <> 0) Then
            i = i + 20 : centerFormat.Alignment = StringAlignment.Near : e.Graphics.DrawString("Discount", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
            centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(Format(Val(SolH.Text), "0.00") & "-", F1, Brushes.Black, New RectangleF(145, i, 125, 20), centerFormat) : i = i + 20 : AfterDisc = Tot1 - Val(SolH.Text)
            centerFormat.Alignment = StringAlignment.Near : e.Graphics.DrawString("Total After Discount", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
            centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(Format(AfterDisc, "0.00"), F1, Brushes.Black, New RectangleF(145, i, 125, 20), centerFormat)
        End If
        ' The second total is the opposite of the first: if the first included VAT, the discount
        ' and MVAT are both taken off (230 − 30 − 30 = 170), otherwise MVAT is added back.
        If (Audit.Checked = True And MVAT <> 0 And Users_Check(5) = True Or (Audit.Checked = False And MVAT <> 0)) Then
            i = i + 20 : AfterDisc = Tot1 - Val(SolH.Text) - MVAT
            centerFormat.Alignment = StringAlignment.Near : e.Graphics.DrawString("Total Without VAT", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
            centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(Format(AfterDisc, "0.00"), F1, Brushes.Black, New RectangleF(145, i, 125, 20), centerFormat)
        ElseIf (MVAT <> 0) Then
            i = i + 20 : AfterDisc = Tot1 - Val(SolH.Text) + MVAT
            centerFormat.Alignment = StringAlignment.Near : e.Graphics.DrawString("Total Including VAT", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
            centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(Format(AfterDisc, "0.00"), F1, Brushes.Black, New RectangleF(145, i, 125, 20), centerFormat)
        End If
        If (MVAT <> 0) Then
            i = i + 20 : centerFormat.Alignment = StringAlignment.Near
            ' The rate is printed beside the VAT label only when Users_ACC_T_VAT is non-zero.
            If (Users_ACC_T_VAT = 0) Then
                e.Graphics.DrawString("VAT", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
            Else
                e.Graphics.DrawString("VAT (" & Users_ACC_T_VAT & "%)", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
            End If
            gStr = Format(MVAT, "0.00") : centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(gStr, F1, Brushes.Black, New RectangleF(145, i, 125, 20), centerFormat)
        End If
        If (Val(SolOther.Text) <> 0) Then
            i = i + 20 : centerFormat.Alignment = StringAlignment.Near : e.Graphics.DrawString("Extra", F1, Brushes.Black, New RectangleF(5, i, 140, 20), centerFormat)
            centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(Format(Val(SolOther.Text), "0.00"), F1, Brushes.Black, New RectangleF(145, i, 125, 20), centerFormat)
        End If
        ' The closing block is placed at fixed offsets from i: the boxed total at +20, Payment
        ' from tColor at +40, Balance from tMensure at +60, a rule at +80 and the timestamp at
        ' +100; i then jumps by 140 to clear it.
        centerFormat.Alignment = StringAlignment.Near : e.Graphics.DrawString("Total Amount", FB, Brushes.Black, New RectangleF(5, i + 20, 140, 20), centerFormat)
        centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(Format(Val(SolNet.Text), "0.00"), FB, Brushes.Black, New RectangleF(145, i + 20, 125, 20), centerFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(145, i + 20, 125, 20))
        centerFormat.Alignment = StringAlignment.Near : e.Graphics.DrawString("Payment", FB2, Brushes.Black, New RectangleF(5, i + 40, 140, 20), centerFormat)
        centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(Format(Val(tColor), "0.00"), FB2, Brushes.Black, New RectangleF(145, i + 40, 125, 20), centerFormat)
        centerFormat.Alignment = StringAlignment.Near : e.Graphics.DrawString("Balance", FB2, Brushes.Black, New RectangleF(5, i + 60, 140, 20), centerFormat)
        centerFormat.Alignment = StringAlignment.Far : e.Graphics.DrawString(Format(Val(tMensure), "0.00"), FB2, Brushes.Black, New RectangleF(145, i + 60, 125, 20), centerFormat)
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(5, i + 80, 265, 1))
        ' The print time is stamped, followed by the salesman's name when one is set.
        centerFormat.Alignment = StringAlignment.Center : If (SalesMan.Text <> "") Then
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString & " - " & SalesMan.Text
        Else
            gStr = Now.ToShortDateString & " " & Now.ToShortTimeString
        End If : e.Graphics.DrawString(gStr, FB2, Brushes.Black, New RectangleF(5, i + 100, 265, 20), centerFormat) : i = i + 140
        centerFormat.Alignment = StringAlignment.Center
        For iR As Integer = 0 To 4
            If (Users_ACC_T_Users_Footer(iR) <> "") Then
                e.Graphics.DrawString(Users_ACC_T_Users_Footer(iR), F1, Brushes.Black, New RectangleF(5, i, 265, 15), centerFormat) : i = i + 15
            End If
        Next : e.HasMorePages = False
        ' The fonts and StringFormat are created on every call, so they are disposed here as well.
        F1.Dispose() : FB2.Dispose() : FBL.Dispose() : FB.Dispose() : centerFormat.Dispose()
    End Sub
End Class
