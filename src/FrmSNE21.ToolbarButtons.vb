' Recalculates the invoice totals and the money balance, and handles the toolbar that edits DG1
' rows. SumNumbers fills Total, MVAT, SolNet and the counters from DG1 for index 1, or Maden, Daen
' and Betwen from DG2 for index 2. The dano flag stops it from running while it is already running
' or while it is off. Copy, cut and paste pass a row through the shared CardG_ variables. Row
' edits then call SumNumbers for both indexes. The list buttons load a chosen invoice with
' Fill_Card, after clearing dano.
Imports System.Drawing.Printing
Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only while dano is True. Because errors resume, dano is set True again at the end even
    ''' after a failure.
    ''' </summary>
    Private Sub SumNumbers(Index As Integer, Sam As Boolean)
        On Error Resume Next

        Dim a As Integer, SoN As Double, a2 As Integer

        If Not dano Then Exit Sub
        dano = False
        If Index = 1 Then       '=جدول الاول

            SoN = 0
            Total.Text = 0
            SumNum.Text = 0
            SumKg.Text = 0

            PDebit = 0          '=تصفير المتبقي
            SolNet.Text = 0     '=صافي الفاتوره
            MVAT.Text = 0       '=صافي الضريبة
            SumLines.Text = 0   '=مجموع الاصناف
            ' The quantity comes from column 8 under Users_Check(11) and from column 9 otherwise.
            ' Column 7 adds up separately in SoN, and the weight is quantity times column 18.
            If DG1.RowCount > 0 Then
                For a = 0 To DG1.RowCount - 1
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) _
                        + Val(DG1(8, a).Value)
                        SumKg.Text = Val(SumKg.Text) _
                        + Val(DG1(8, a).Value) * Val(DG1(18, a).Value)
                    Else
                        SoN = SoN + Val(DG1(7, a).Value)
                        SumKg.Text = Val(SumKg.Text) _
                        + Val(DG1(9, a).Value) * Val(DG1(18, a).Value)
                        SumNum.Text = Val(SumNum.Text) _
                        + Val(DG1(9, a).Value)
                    End If

                    ' With Audit, VAT is added on top: 115 at 15% gives 17.25. Without Audit, VAT
                    ' is taken out of an inclusive total: 115 gives 15.
                    If Audit.Checked Then
                        DG1(14, a).Value = _
                        Math.Round((Val(DG1(13, a).Value) * _
                        Val(DG1(11, a).Value)) / 100, Users_Digits)

                    Else
                        DG1(14, a).Value = Math.Round(Val(DG1(13, a).Value) _
                        - (Val(DG1(13, a).Value) / (1 + Val(DG1(11, a).Value) / 100)), Users_Digits)
                    End If
                    MVAT.Text = Val(MVAT.Text) + Val(DG1(14, a).Value)
                    Total.Text = Val(Total.Text) + Val(DG1(13, a).Value)

                    ' Only rows with a code count as lines. Every row header gets a 1-based
                    ' number.
                    If DG1(2, a).Value <> "" Then SumLines.Text = (Val(SumLines.Text) + 1)
                    a2 = a + 1
                    DG1.Rows(a).HeaderCell.Value = a2.ToString
                Next

                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                ' A non-zero column 7 sum is added as "qty / SoN".
                If Not SoN = 0 Then SumNum.Text = SumNum.Text & " / " & SoN
                ' A non-zero Discount replaces SolH with that percentage of Total.
                If Not Discount = 0 Then SolH.Text = Math.Round((Val(Total.Text) * Val(Discount)) / 100, Users_Digits)
                ' VAT is reduced by the discount's share of Total. For example, Total 200, SolH 20
                ' and MVAT 30 give 27.
                If (Not Val(SolH.Text) = 0) And (Not Val(Total.Text) = 0) _
                Then MVAT.Text = Math.Round((((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) _
                / Val(Total.Text)), Users_Digits) Else MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                ' VAT is 0 when Users_Check(17) is off, or for "Shift 4" with Users_EmpChk(87).
                If Not Users_Check(17) Then MVAT.Text = 0
                '=For Ministry
                If TPay.Text = "Shift 4" And Users_EmpChk(87) Then
                    MVAT.Text = 0
                End If

                ' Without Audit, VAT is already inside Total. With Audit, it is added: 200 + 27 +
                ' 0 − 20 gives 207.
                If Not Audit.Checked Then SolNet.Text = Math.Round(CDbl((Val(Total.Text) - Val(SolH.Text)) + Val(SolOther.Text)), Users_Digits) _
                Else SolNet.Text = Math.Round(Val(Total.Text) + Val(MVAT.Text) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)

                '=حساب المتبقي
                PDebit = Math.Round((Val(SolNet.Text) - SolPay), Users_Digits)
                Ins_To_Flex2()
            End If

        Else
            '=جدول الثاني

            SoN = 0 : Maden = 0 : Daen = 0 : Betwen = 0
            ' A SolM of 0 would divide by zero below, so it is set to 1.
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then
                For a = 0 To DG2.RowCount - 1
                    ' When Sam is True, only rows with a code are counted.
                    If (Sam And (DG2(2, a).Value <> "")) Or (Not Sam) Then
                        ' Rows without a currency, without a code, or in SMoney use SolM and take
                        ' RMoney in column 8. Other rows use their own column 7 rate.
                        If DG2(6, a).Value = "" Or DG2(2, a).Value = "" _
                            Or DG2(6, a).Value = SMoney.Text Then
                            SoN = Val(SolM.Text)
                            DG2(8, a).Value = RMoney.Text
                        Else
                            SoN = Val(DG2(7, a).Value)
                            ' A zero rate falls back to SolM only without Users_Check(33). With
                            ' it, the row adds 0.
                            If SoN = 0 And Not Users_Check(33) Then SoN = Val(SolM.Text)
                        End If

                        '=Money
                        If Users_Check(33) Then
                            Maden = Maden + Val(DG2(0, a).Value) * SoN          '=Maden
                            Daen = Daen + Val(DG2(1, a).Value) * SoN            '=Daen
                        Else
                            Maden = Maden + Val(DG2(0, a).Value) / SoN          '=Maden
                            Daen = Daen + Val(DG2(1, a).Value) / SoN            '=Daen
                        End If

                    End If
                Next

                If Users_Check(33) Then
                    Maden = Math.Round(Maden / Val(SolM.Text), Users_Digits)
                    Daen = Math.Round(Daen / Val(SolM.Text), Users_Digits)
                Else
                    Maden = Math.Round(Maden * Val(SolM.Text), Users_Digits)
                    Daen = Math.Round(Daen * Val(SolM.Text), Users_Digits)
                End If
                Betwen = Math.Round(Math.Abs(Maden - Daen), Users_Digits)   '=الفرق

            End If      '=DG2.

        End If          '=Index=1
        dano = True
    End Sub
    ''' <summary>
    ''' Inserts a blank row after the current one, or at 0 when the grid is empty, and keeps the
    ''' same column.
    ''' </summary>
    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next

        If DG1.RowCount = 0 Then
            DG1.Rows.Insert(0)
            DG1.CurrentCell = DG1.Rows(0).Cells(0)
        Else
            DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
            DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
        End If
    End Sub

    ''' <summary>
    ''' Copies all 19 columns of the current row into the CardG_ variables. Numeric columns are
    ''' converted with Val.
    ''' </summary>
    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        CardG_Stock = DG1(0, DG1.CurrentRow.Index).Value
        CardG_Group = DG1(1, DG1.CurrentRow.Index).Value
        CardG_Code = DG1(2, DG1.CurrentRow.Index).Value
        CardG_Name = DG1(3, DG1.CurrentRow.Index).Value
        CardG_Money = DG1(4, DG1.CurrentRow.Index).Value
        CardG_RMoney = DG1(5, DG1.CurrentRow.Index).Value
        CardG_Mensure = DG1(6, DG1.CurrentRow.Index).Value
        CardG_Color = DG1(7, DG1.CurrentRow.Index).Value
        CardG_Qty = Val(DG1(8, DG1.CurrentRow.Index).Value)
        CardG_Type = DG1(9, DG1.CurrentRow.Index).Value
        CardG_Daen = Val(DG1(10, DG1.CurrentRow.Index).Value)
        CardG_Maden = Val(DG1(11, DG1.CurrentRow.Index).Value)
        CardG_UPrice = Val(DG1(12, DG1.CurrentRow.Index).Value)
        CardG_Total = Val(DG1(13, DG1.CurrentRow.Index).Value)
        CardG_SolM = Val(DG1(14, DG1.CurrentRow.Index).Value)
        CardG_Note = (DG1(15, DG1.CurrentRow.Index).Value)
        CardG_Stock1 = DG1(16, DG1.CurrentRow.Index).Value
        CardG_NumNow = Val(DG1(17, DG1.CurrentRow.Index).Value)  '=الكمية المتاحة بالمخزن
        CardG_Kg = (DG1(18, DG1.CurrentRow.Index).Value)
    End Sub

    ''' <summary>
    ''' Copies the row like Copy, then blanks its cells without removing the row, and recalculates.
    ''' </summary>
    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        On Error Resume Next

        If DG1.RowCount = 0 Then Exit Sub
        CardG_Stock = DG1(0, DG1.CurrentRow.Index).Value
        CardG_Group = DG1(1, DG1.CurrentRow.Index).Value
        CardG_Code = DG1(2, DG1.CurrentRow.Index).Value
        CardG_Name = DG1(3, DG1.CurrentRow.Index).Value
        CardG_Money = DG1(4, DG1.CurrentRow.Index).Value
        CardG_RMoney = DG1(5, DG1.CurrentRow.Index).Value
        CardG_Mensure = DG1(6, DG1.CurrentRow.Index).Value
        CardG_Color = DG1(7, DG1.CurrentRow.Index).Value
        CardG_Qty = Val(DG1(8, DG1.CurrentRow.Index).Value)
        CardG_Type = DG1(9, DG1.CurrentRow.Index).Value
        CardG_Daen = Val(DG1(10, DG1.CurrentRow.Index).Value)
        CardG_Maden = Val(DG1(11, DG1.CurrentRow.Index).Value)
        CardG_UPrice = Val(DG1(12, DG1.CurrentRow.Index).Value)
        CardG_Total = Val(DG1(13, DG1.CurrentRow.Index).Value)
        CardG_SolM = Val(DG1(14, DG1.CurrentRow.Index).Value)
        CardG_Note = (DG1(15, DG1.CurrentRow.Index).Value)
        CardG_Stock1 = DG1(16, DG1.CurrentRow.Index).Value
        CardG_NumNow = Val(DG1(17, DG1.CurrentRow.Index).Value)  '=الكمية المتاحة بالمخزن
        CardG_Kg = (DG1(18, DG1.CurrentRow.Index).Value)

        DG1(0, DG1.CurrentRow.Index).Value = ""
        DG1(1, DG1.CurrentRow.Index).Value = ""
        DG1(2, DG1.CurrentRow.Index).Value = ""
        DG1(3, DG1.CurrentRow.Index).Value = ""
        DG1(4, DG1.CurrentRow.Index).Value = ""
        DG1(5, DG1.CurrentRow.Index).Value = ""
        DG1(6, DG1.CurrentRow.Index).Value = ""
        DG1(7, DG1.CurrentRow.Index).Value = ""
        DG1(8, DG1.CurrentRow.Index).Value = ""
        DG1(9, DG1.CurrentRow.Index).Value = ""
        DG1(10, DG1.CurrentRow.Index).Value = ""
        DG1(11, DG1.CurrentRow.Index).Value = ""
        DG1(12, DG1.CurrentRow.Index).Value = ""
        DG1(13, DG1.CurrentRow.Index).Value = ""
        DG1(14, DG1.CurrentRow.Index).Value = ""
        DG1(15, DG1.CurrentRow.Index).Value = ""
        DG1(16, DG1.CurrentRow.Index).Value = ""
        DG1(17, DG1.CurrentRow.Index).Value = ""      '=الكمية المتاحة
        DG1(18, DG1.CurrentRow.Index).Value = ""

        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' The count is asked for, with a default of 1. Non-numeric input gives 0 copies. Each copy
    ''' becomes the current row, so the copies stack downward.
    ''' </summary>
    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click

        On Error Resume Next
        i = Val(InputBox(LMessage(20), STitle, 1))
        For j = 1 To i
            If DG1.RowCount = 0 Then
                DG1.Rows.Insert(0)
                DG1.CurrentCell = DG1.Rows(0).Cells(0)
            Else
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
            End If

            DG1(0, DG1.CurrentRow.Index).Value = CardG_Stock
            DG1(1, DG1.CurrentRow.Index).Value = CardG_Group
            DG1(2, DG1.CurrentRow.Index).Value = CardG_Code
            DG1(3, DG1.CurrentRow.Index).Value = CardG_Name
            DG1(4, DG1.CurrentRow.Index).Value = CardG_Money
            ' Column 5 goes through Ins_Num and falls back to the copied value when Ins_Num
            ' returns an empty string. The result becomes the new CardG_RMoney for the next copy.
            DG1(5, DG1.CurrentRow.Index).Value = Ins_Num(CardG_RMoney)
            If DG1(5, DG1.CurrentRow.Index).Value = "" Then
                DG1(5, DG1.CurrentRow.Index).Value = CardG_RMoney
            End If
            CardG_RMoney = DG1(5, DG1.CurrentRow.Index).Value
            DG1(6, DG1.CurrentRow.Index).Value = CardG_Mensure
            DG1(7, DG1.CurrentRow.Index).Value = CardG_Color
            DG1(8, DG1.CurrentRow.Index).Value = CardG_Qty
            DG1(9, DG1.CurrentRow.Index).Value = CardG_Type
            DG1(10, DG1.CurrentRow.Index).Value = CardG_Daen
            DG1(11, DG1.CurrentRow.Index).Value = CardG_Maden
            DG1(12, DG1.CurrentRow.Index).Value = CardG_UPrice
            DG1(13, DG1.CurrentRow.Index).Value = CardG_Total
            DG1(14, DG1.CurrentRow.Index).Value = CardG_SolM
            DG1(15, DG1.CurrentRow.Index).Value = CardG_Note
            DG1(16, DG1.CurrentRow.Index).Value = CardG_Stock1
            DG1(17, DG1.CurrentRow.Index).Value = CardG_NumNow
            DG1(18, DG1.CurrentRow.Index).Value = CardG_Kg
        Next
        SumNumbers(1, False)
        SumNumbers(2, False)

    End Sub

    ''' <summary>
    ''' Removes the current row after a confirmation, then recalculates both totals.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG1.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbYesNo + vbCritical, STitle) = vbYes Then
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            SumNumbers(1, False)
            SumNumbers(2, False)
            DG1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Searches visible columns from the cell after the current one to the end of the grid, without
    ''' wrapping to the top. The shared Ok is overwritten by the match test.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim i1 As Integer, i2 As Integer, Frm As FrmKey

        If DG1.RowCount = 0 Then Exit Sub
        Frm = New FrmKey()
        Using Frm
        Frm.Text1.Text = SFind
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            SFind = Frm.Text1.Text
            If SFind <> "" Then
                i1 = DG1.CurrentCell.ColumnIndex + 1
                For i2 = DG1.CurrentRow.Index To _
                DG1.RowCount - 1
                    For J = i1 To DG1.ColumnCount - 1
                        If Not DG1.Columns(J).Visible Then GoTo 50
                        Ok = InStr(DG1.Rows(i2).Cells(J).FormattedValue, SFind) <> 0
                        If Ok Then
                            DG1.CurrentCell = DG1.Rows(i2).Cells(J)
                            DG1.Rows(i2).Cells(J).Selected = True
                            DG1.Focus()
                            Exit Sub
                        End If
50:                 Next
                    i1 = 0
                    Application.DoEvents()
                Next
            End If
        End If
        End Using
    End Sub

    ''' <summary>
    ''' With T_NumRec set to 125, FrmFixedE runs. If PassGo is set, it reloads the fields, sizes and
    ''' headers. Without Users_Check(11), the captions of columns 5 to 9 are remapped.
    ''' </summary>
    Private Sub CmdFields_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        Dim a As Integer
        T_NumRec = 125   '=رقم الشاشة
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            DG_Size()
            For a = 0 To 15
                DG1.Columns(a).HeaderText = Caption2_List.Items(a)
            Next
            If Not Users_Check(11) Then
                DG1.Columns(5).HeaderText = Caption2_List.Items(6)
                DG1.Columns(6).HeaderText = Caption2_List.Items(7)
                DG1.Columns(7).HeaderText = Caption2_List.Items(5)
                DG1.Columns(8).HeaderText = Caption2_List.Items(9)
                DG1.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sorts DG1 by column 3, removes rows from the top while that cell is empty, then adds 50
    ''' blank rows.
    ''' </summary>
    Private Sub CmdRef_Click(sender As Object, e As EventArgs) Handles CmdRef.Click
        On Error Resume Next
        Dim i As Integer
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        For i = 0 To DG1.RowCount - 1
            If DG1(3, 0).Value = "" Or DG1(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else
                Exit For
            End If
        Next

        DG1.RowCount += 50
        SumNumbers(1, False)

    End Sub

    ''' <summary>
    ''' Prints one bill with PrintPageHandler2 to Users_Text01, with tColor and tMensure at 0. No
    ''' printer check is made first.
    ''' </summary>
    Private Sub CmdBillPrint_Click(sender As Object, e As EventArgs) Handles CmdBillPrint.Click
        On Error Resume Next
        Dim printDoc As New PrintDocument()
        tColor = 0 : tMensure = 0
        printDoc.PrinterSettings.PrinterName = Users_Text01
        AddHandler printDoc.PrintPage, AddressOf PrintPageHandler2
        printDoc.Print()
        RemoveHandler printDoc.PrintPage, AddressOf PrintPageHandler2
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Lists invoices with CodeInv 8, the same code S_Save passes as "8". Choosing one applies
    ''' permission 102, clears dano and loads the invoice at T_NumRec.
    ''' </summary>
    Private Sub CmdDraftList_Click(sender As Object, e As EventArgs) Handles CmdDraftList.Click
        Dim Frm As FrmSME1
        Frm = New FrmSME1
        Frm.CodeInv = 8
        Frm.tFoFo = 0    '=مسودة فواتير المبيعات
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card(True)
        End If
        Frm.Dispose()
    End Sub

    ''' <summary>
    ''' Does the same as the draft list, using FrmSME2 and no tFoFo.
    ''' </summary>
    Private Sub CmdInvList_Click(sender As Object, e As EventArgs) Handles CmdInvList.Click
        Dim Frm As FrmSME2
        Frm = New FrmSME2
        Frm.CodeInv = 8
        If Frm.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card(True)
        End If
        Frm.Dispose()
    End Sub
End Class
