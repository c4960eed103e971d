' Totals the invoice grids and handles the row toolbar commands. SumNumbers is the shared
' recalculation: index 1 sums the item grid DG1 into the total, VAT and net boxes, and index 2
' sums DG2 into Maden, Daen and Betwen. The dano flag guards SumNumbers against re-entry. The
' insert, copy, cut, paste and delete handlers use the CardG_ fields as a one-row clipboard and
' re-total after changing rows. The remaining handlers search the grid, reapply column captions,
' compact the grid, print a bill and load a draft or invoice chosen from a list.
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' dano acts as a re-entry guard. A call made while dano is False returns at once, and dano is
    ''' set back to True only at the end. Under On Error Resume Next, an error part-way through
    ''' still reaches that last line.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        On Error Resume Next
        If dano = False Then Exit Sub
        dano = False
        Dim Ex As Double
        Dim R As Integer
        Dim Rate As Double
        Dim H2 As Integer
        If Index = 1 Then
            ' Index 1 zeroes the totals first, so a grid with no rows leaves them all at 0 and
            ' skips Ins_To_Flex2.
            Ex = 0 : Total.Text = 0 : SumNum.Text = 0 : SumKg.Text = 0 : PDebit = 0 : SolNet.Text = 0 : MVAT.Text = 0 : SumLines.Text = 0
            If DG1.RowCount > 0 Then
                For R = 0 To DG1.RowCount - 1
                    ' With flag 11 set, column 8 is the quantity. Otherwise column 9 is the
                    ' quantity and column 7 is summed separately into Ex, which is shown after a
                    ' slash, for example 12 / 4. Weight is the quantity × column 18.
                    If Users_Check(11) = True Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(8, R).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG1.Item(8, R).Value) * Val(DG1.Item(18, R).Value)
                    Else
                        Ex = Ex + Val(DG1.Item(7, R).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG1.Item(9, R).Value) * Val(DG1.Item(18, R).Value)
                        SumNum.Text = Val(SumNum.Text) + Val(DG1.Item(9, R).Value)
                    End If
                    ' Column 14 holds the VAT for each line. With Audit checked, VAT is added on
                    ' top of the line total, so 100 at 15% gives 15. Otherwise VAT is taken out of
                    ' a total that already includes it, so 115 at 15% gives 15.
                    If Audit.Checked = True Then
                        DG1.Item(14, R).Value = Math.Round(Val(DG1.Item(13, R).Value) * Val(DG1.Item(11, R).Value) / 100, Users_Digits)
                    Else
                        DG1.Item(14, R).Value = Math.Round(Val(DG1.Item(13, R).Value) - Val(DG1.Item(13, R).Value) / (1 + (Val(DG1.Item(11, R).Value) / 100)), Users_Digits)
                    End If
                    MVAT.Text = Val(MVAT.Text) + Val(DG1.Item(14, R).Value)
                    Total.Text = Val(Total.Text) + Val(DG1.Item(13, R).Value)
                    ' Only rows with an item code count as lines. Every row gets its 1-based
                    ' number in the row header.
                    If DG1.Item(2, R).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    DG1.Rows(R).HeaderCell.Value = (R + 1).ToString
                Next
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                If Ex <> 0 Then SumNum.Text = SumNum.Text & " / " & Ex
                ' A non-zero Discount rate rewrites SolH as that percentage of Total. VAT is then
                ' scaled by the share left after the discount, so Total 200, SolH 20 and VAT 30
                ' give 27.
                If Discount <> 0 Then
                    SolH.Text = Math.Round(Val(Total.Text) * Val(Discount) / 100, Users_Digits)
                End If
                If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                    MVAT.Text = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * Val(MVAT.Text)) / Val(Total.Text), Users_Digits)
                Else
                    MVAT.Text = Math.Round(Val(MVAT.Text), Users_Digits)
                End If
                ' VAT is set to zero when flag 17 is off, or for the fixed TPay literal when
                ' employee flag 87 is set.
                If Users_Check(17) = False Then
                    MVAT.Text = 0
                End If
                If TPay.Text = "وردية 4" And Users_EmpChk(87) = True Then
                    MVAT.Text = 0
                End If
                ' Without Audit, the line totals already contain the VAT, so the net is Total -
                ' SolH + SolOther. With Audit, MVAT is added on top.
                If Audit.Checked = False Then
                    SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                Else
                    SolNet.Text = Math.Round((Val(Total.Text) + Val(MVAT.Text)) + Val(SolOther.Text) - Val(SolH.Text), Users_Digits)
                End If
                ' PDebit is the part of the net not covered by SolPay, which S_Save sets.
                PDebit = Math.Round(Val(SolNet.Text) - SolPay, Users_Digits)
                Ins_To_Flex2()
            End If
        Else
            ' Index 2 converts the amounts in columns 0 and 1 of each DG2 row by a rate and sums
            ' them into Maden and Daen. SolM becomes 1 when it is empty or zero, so the divisions
            ' by SolM below never use 0.
            Rate = 0 : Maden = 0 : Daen = 0 : Betwen = 0
            If Val(SolM.Text) = 0 Then SolM.Text = 1
            If DG2.RowCount > 0 Then
                For H2 = 0 To DG2.RowCount - 1
                    ' When Sam is True, only rows with a code in column 2 are counted.
                    If ((Sam = True And DG2.Item(2, H2).Value <> "") Or Sam = False) Then
                        ' Rows in the SMoney currency, rows with no currency and rows with no code
                        ' use SolM and have column 8 set to RMoney.Text. Other rows use their own
                        ' rate from column 7, which falls back to SolM when zero unless flag 33 is
                        ' set.
                        If DG2.Item(6, H2).Value = "" Or DG2.Item(2, H2).Value = "" Or DG2.Item(6, H2).Value = SMoney.Text Then
                            Rate = Val(SolM.Text)
                            DG2.Item(8, H2).Value = RMoney.Text
                        Else
                            Rate = Val(DG2.Item(7, H2).Value)
                            If Rate = 0 And Not Users_Check(33) Then Rate = Val(SolM.Text)
                        End If
                        ' Flag 33 multiplies by each rate and then divides the sums by SolM.
                        ' Otherwise the code divides by the rate and multiplies by SolM. For
                        ' example, amount 50 at rate 2 with SolM 1 gives 100 under flag 33 and 25
                        ' otherwise. Betwen is the absolute gap between the two sums.
                        If Users_Check(33) = True Then
                            Maden = Maden + Val(DG2.Item(0, H2).Value) * Rate
                            Daen = Daen + Val(DG2.Item(1, H2).Value) * Rate
                        Else
                            Maden = Maden + Val(DG2.Item(0, H2).Value) / Rate
                            Daen = Daen + Val(DG2.Item(1, H2).Value) / Rate
                        End If
                    End If
                Next
                If Users_Check(33) = True Then
                    Maden = Math.Round(Maden / Val(SolM.Text), Users_Digits)
                    Daen = Math.Round(Daen / Val(SolM.Text), Users_Digits)
                Else
                    Maden = Math.Round(Maden * Val(SolM.Text), Users_Digits)
                    Daen = Math.Round(Daen * Val(SolM.Text), Users_Digits)
                End If
                Betwen = Math.Round(Math.Abs(Maden - Daen), Users_Digits)
            End If
        End If
        dano = True
    End Sub

    ''' <summary>
    ''' Inserts an empty row below the current one and moves to the same column in it. An empty grid
    ''' gets row 0 and column 0 instead.
    ''' </summary>
    Private Sub CmdInsert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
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
    ''' Copies all 19 cells of the current row into the CardG_ fields, which CmdPast reads back.
    ''' Columns 8, 10 to 14 and 17 go through Val, so blank cells become 0.
    ''' </summary>
    Private Sub CmdCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        CardG_Stock = DG1.Item(0, DG1.CurrentRow.Index).Value
        CardG_Group = DG1.Item(1, DG1.CurrentRow.Index).Value
        CardG_Code = DG1.Item(2, DG1.CurrentRow.Index).Value
        CardG_Name = DG1.Item(3, DG1.CurrentRow.Index).Value
        CardG_Money = DG1.Item(4, DG1.CurrentRow.Index).Value
        CardG_RMoney = DG1.Item(5, DG1.CurrentRow.Index).Value
        CardG_Mensure = DG1.Item(6, DG1.CurrentRow.Index).Value
        CardG_Color = DG1.Item(7, DG1.CurrentRow.Index).Value
        CardG_Qty = Val(DG1.Item(8, DG1.CurrentRow.Index).Value)
        CardG_Type = DG1.Item(9, DG1.CurrentRow.Index).Value
        CardG_Daen = Val(DG1.Item(10, DG1.CurrentRow.Index).Value)
        CardG_Maden = Val(DG1.Item(11, DG1.CurrentRow.Index).Value)
        CardG_UPrice = Val(DG1.Item(12, DG1.CurrentRow.Index).Value)
        CardG_Total = Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
        CardG_SolM = Val(DG1.Item(14, DG1.CurrentRow.Index).Value)
        CardG_Note = DG1.Item(15, DG1.CurrentRow.Index).Value
        CardG_Stock1 = DG1.Item(16, DG1.CurrentRow.Index).Value
        CardG_NumNow = Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
        CardG_Kg = DG1.Item(18, DG1.CurrentRow.Index).Value
    End Sub

    ''' <summary>
    ''' Captures the row in the same way as CmdCopy, then blanks the row's cells instead of removing
    ''' the row, and re-totals both grids.
    ''' </summary>
    Private Sub CmdCut_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        On Error Resume Next
        If DG1.RowCount = 0 Then Exit Sub
        CardG_Stock = DG1.Item(0, DG1.CurrentRow.Index).Value
        CardG_Group = DG1.Item(1, DG1.CurrentRow.Index).Value
        CardG_Code = DG1.Item(2, DG1.CurrentRow.Index).Value
        CardG_Name = DG1.Item(3, DG1.CurrentRow.Index).Value
        CardG_Money = DG1.Item(4, DG1.CurrentRow.Index).Value
        CardG_RMoney = DG1.Item(5, DG1.CurrentRow.Index).Value
        CardG_Mensure = DG1.Item(6, DG1.CurrentRow.Index).Value
        CardG_Color = DG1.Item(7, DG1.CurrentRow.Index).Value
        CardG_Qty = Val(DG1.Item(8, DG1.CurrentRow.Index).Value)
        CardG_Type = DG1.Item(9, DG1.CurrentRow.Index).Value
        CardG_Daen = Val(DG1.Item(10, DG1.CurrentRow.Index).Value)
        CardG_Maden = Val(DG1.Item(11, DG1.CurrentRow.Index).Value)
        CardG_UPrice = Val(DG1.Item(12, DG1.CurrentRow.Index).Value)
        CardG_Total = Val(DG1.Item(13, DG1.CurrentRow.Index).Value)
        CardG_SolM = Val(DG1.Item(14, DG1.CurrentRow.Index).Value)
        CardG_Note = DG1.Item(15, DG1.CurrentRow.Index).Value
        CardG_Stock1 = DG1.Item(16, DG1.CurrentRow.Index).Value
        CardG_NumNow = Val(DG1.Item(17, DG1.CurrentRow.Index).Value)
        CardG_Kg = DG1.Item(18, DG1.CurrentRow.Index).Value
        DG1.Item(0, DG1.CurrentRow.Index).Value = ""
        DG1.Item(1, DG1.CurrentRow.Index).Value = ""
        DG1.Item(2, DG1.CurrentRow.Index).Value = ""
        DG1.Item(3, DG1.CurrentRow.Index).Value = ""
        DG1.Item(4, DG1.CurrentRow.Index).Value = ""
        DG1.Item(5, DG1.CurrentRow.Index).Value = ""
        DG1.Item(6, DG1.CurrentRow.Index).Value = ""
        DG1.Item(7, DG1.CurrentRow.Index).Value = ""
        DG1.Item(8, DG1.CurrentRow.Index).Value = ""
        DG1.Item(9, DG1.CurrentRow.Index).Value = ""
        DG1.Item(10, DG1.CurrentRow.Index).Value = ""
        DG1.Item(11, DG1.CurrentRow.Index).Value = ""
        DG1.Item(12, DG1.CurrentRow.Index).Value = ""
        DG1.Item(13, DG1.CurrentRow.Index).Value = ""
        DG1.Item(14, DG1.CurrentRow.Index).Value = ""
        DG1.Item(15, DG1.CurrentRow.Index).Value = ""
        DG1.Item(16, DG1.CurrentRow.Index).Value = ""
        DG1.Item(17, DG1.CurrentRow.Index).Value = ""
        DG1.Item(18, DG1.CurrentRow.Index).Value = ""
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Asks for a copy count, defaulting to 1, and inserts that many rows below the current one,
    ''' each filled from the CardG_ fields. An answer that is not a number, or is 0, gives i 0, so
    ''' no rows are added.
    ''' </summary>
    Private Sub CmdPast_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        On Error Resume Next
        i = Val(InputBox(LMessage(20), STitle, "1"))
        Dim K As Integer
        For K = 1 To i
            If DG1.RowCount = 0 Then
                DG1.Rows.Insert(0)
                DG1.CurrentCell = DG1.Rows(0).Cells(0)
            Else
                DG1.Rows.Insert(DG1.CurrentRow.Index + 1)
                DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(DG1.CurrentCell.ColumnIndex)
            End If
            DG1.Item(0, DG1.CurrentRow.Index).Value = CardG_Stock
            DG1.Item(1, DG1.CurrentRow.Index).Value = CardG_Group
            DG1.Item(2, DG1.CurrentRow.Index).Value = CardG_Code
            DG1.Item(3, DG1.CurrentRow.Index).Value = CardG_Name
            DG1.Item(4, DG1.CurrentRow.Index).Value = CardG_Money
            ' Column 5 goes through Ins_Num. If that gives an empty value, the copied value is
            ' kept. The result is stored back in CardG_RMoney for the next copy.
            DG1.Item(5, DG1.CurrentRow.Index).Value = Ins_Num(CardG_RMoney)
            If DG1.Item(5, DG1.CurrentRow.Index).Value = "" Then DG1.Item(5, DG1.CurrentRow.Index).Value = CardG_RMoney
            CardG_RMoney = DG1.Item(5, DG1.CurrentRow.Index).Value
            DG1.Item(6, DG1.CurrentRow.Index).Value = CardG_Mensure
            DG1.Item(7, DG1.CurrentRow.Index).Value = CardG_Color
            DG1.Item(8, DG1.CurrentRow.Index).Value = CardG_Qty
            DG1.Item(9, DG1.CurrentRow.Index).Value = CardG_Type
            DG1.Item(10, DG1.CurrentRow.Index).Value = CardG_Daen
            DG1.Item(11, DG1.CurrentRow.Index).Value = CardG_Maden
            DG1.Item(12, DG1.CurrentRow.Index).Value = CardG_UPrice
            DG1.Item(13, DG1.CurrentRow.Index).Value = CardG_Total
            DG1.Item(14, DG1.CurrentRow.Index).Value = CardG_SolM
            DG1.Item(15, DG1.CurrentRow.Index).Value = CardG_Note
            DG1.Item(16, DG1.CurrentRow.Index).Value = CardG_Stock1
            DG1.Item(17, DG1.CurrentRow.Index).Value = CardG_NumNow
            DG1.Item(18, DG1.CurrentRow.Index).Value = CardG_Kg
        Next
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Delete asks for confirmation and removes the whole row, unlike CmdCut, which only blanks it.
    ''' </summary>
    Private Sub CmdDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        If DG1.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), MsgBoxStyle.YesNo + MsgBoxStyle.Critical, STitle) = MsgBoxResult.Yes Then
            DG1.Rows.RemoveAt(DG1.CurrentRow.Index)
            SumNumbers(1, False)
            SumNumbers(2, False)
            DG1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Searches the displayed text of visible cells for SFind. The search starts just right of the
    ''' current cell, runs row by row to the end, and selects the first match. SFind is kept between
    ''' searches, so repeating the command moves on from the last match. Ok is reused to hold the
    ''' InStr result, so a search overwrites it.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim R, w, X1 As Integer
        If DG1.RowCount = 0 Then Exit Sub
        Using fom As New FrmKey
        fom.Text1.Text = SFind
        If fom.ShowDialog(Me) = DialogResult.OK Then
            SFind = fom.Text1.Text
            If SFind <> "" Then
                X1 = DG1.CurrentCell.ColumnIndex + 1
                For R = DG1.CurrentRow.Index To DG1.RowCount - 1
                    For w = X1 To DG1.ColumnCount - 1
                        If DG1.Columns(w).Visible = False Then Continue For
                        Ok = InStr(DG1.Rows(R).Cells(w).FormattedValue, SFind)
                        If Ok = True Then
                            DG1.CurrentCell = DG1.Rows(R).Cells(w)
                            DG1.Rows(R).Cells(w).Selected = True
                            DG1.Focus()
                            Exit Sub
                        End If
                    Next
                    ' After the first row, each row is scanned from column 0. DoEvents keeps the
                    ' form responsive during long scans.
                    X1 = 0
                    Application.DoEvents()
                Next
            End If
        End If
        End Using
    End Sub

    ''' <summary>
    ''' Once FrmFixedA sets PassGo, the fields and column sizes are reloaded and the first 16
    ''' captions are taken from Caption2_List. When flag 11 is off, columns 5 to 9 take their
    ''' captions from the list in a swapped order.
    ''' </summary>
    Private Sub CmdFields_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdFields.Click
        T_NumRec = 25
        FrmFixedA.ShowDialog(Me)
        If PassGo = True Then
            Get_Fields()
            DG_Size()
            For C As Integer = 0 To 15
                DG1.Columns(C).HeaderText = Caption2_List.Items(C)
            Next
            If Users_Check(11) = False Then
                DG1.Columns(5).HeaderText = Caption2_List.Items(6)
                DG1.Columns(6).HeaderText = Caption2_List.Items(7)
                DG1.Columns(7).HeaderText = Caption2_List.Items(5)
                DG1.Columns(8).HeaderText = Caption2_List.Items(9)
                DG1.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sorts the grid by item name in column 3, deletes leading rows whose name is empty, then
    ''' appends 50 blank rows. Each pass tests only row 0, so deletion stops at the first row that
    ''' has a name.
    ''' </summary>
    Private Sub CmdRef_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdRef.Click
        On Error Resume Next
        DG1.Sort(DG1.Columns(3), System.ComponentModel.ListSortDirection.Ascending)
        Dim K As Integer
        For K = 0 To DG1.RowCount - 1
            If DG1.Item(3, 0).Value = "" Or DG1.Item(3, 0).Value Is Nothing Then
                DG1.Rows.RemoveAt(0)
            Else : Exit For
            End If
        Next
        DG1.RowCount += 50
        SumNumbers(1, False)

    End Sub
    ''' <summary>
    ''' Prints the bill again through PrintPageHandler2 with tColor and tMensure both set to 0.
    ''' </summary>
    Private Sub CmdBillPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBillPrint.Click
        On Error Resume Next
        Dim p As New Drawing.Printing.PrintDocument
        tColor = 0 : tMensure = 0
        p.PrinterSettings.PrinterName = Users_Text01
        AddHandler p.PrintPage, AddressOf Me.PrintPageHandler2
        p.Print()
        RemoveHandler p.PrintPage, AddressOf Me.PrintPageHandler2
        BBarCode.Focus()
    End Sub

    ''' <summary>
    ''' Opens the draft list for code 8. On OK, T_NumRec becomes NumRec, edit rights follow
    ''' permission 102, and Fill_Card(True) loads the record. Clearing dano makes SumNumbers return
    ''' early until something sets dano back to True.
    ''' </summary>
    Private Sub CmdDraftList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdDraftList.Click
        Dim FrmI As New FrmSMA1
        FrmI.CodeInv = 8
        FrmI.tFoFo = 0
        If FrmI.ShowDialog(Me) = DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card(True)
        End If
        FrmI.Dispose()
    End Sub
    ''' <summary>
    ''' Performs the same load as CmdDraftList, but through FrmSMA2 and without setting tFoFo.
    ''' </summary>
    Private Sub CmdInvList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdInvList.Click
        Dim FrmI As New FrmSMA2
        FrmI.CodeInv = 8
        If FrmI.ShowDialog(Me) = DialogResult.OK Then
            New_Edit(18) = Users_CheckL(102)
            dano = False
            NumRec = T_NumRec
            Fill_Card(True)
        End If
        FrmI.Dispose()
    End Sub

End Class
