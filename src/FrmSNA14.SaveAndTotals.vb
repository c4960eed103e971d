' Saves the supplier document and keeps its figures in step. SumNumbers totals the item grid DG
' and the ledger grid DG2, and each editing command calls it after changing cells. S_Save
' recomputes both totals, checks the supplier and the document number, and settles posting. It
' then stores the document through SS_Save and resets permissions with Majed. SumNumbers clears
' the shared dano flag while it writes, so change handlers that test dano do not recalculate in
' turn. MSolM holds the last saved or selected rate, which is the base CmdCMoney_Click rescales
' prices from.
Imports System.Data.OleDb
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.SqlClient

Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form


#Region "Save & Majed proc & [ Edit_Column & SumNumbers ]"

    ''' <summary>
    ''' Each check below can set Ok to False and stop the chain. IsRef True also runs Ref(1) and
    ''' Ref(2) after a successful save, while CmdNew_Click and CmdExit_Click pass False. The ledger
    ''' pass here counts only rows with a filled column 2.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next

        Open_Net()

        SumNumbers(1, False)
        SumNumbers(2, True)

        ' NumCode is 0 when the supplier lookups in SCode_TextChanged and SName_TextChanged found
        ' no account, so saving is refused.
        If NumCode = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال المورد", MsgBoxStyle.Exclamation, STitle)
            Ok = False
            SCode.Focus()
        Else
            ' A blank number skips the duplicate check. Otherwise Is_Older runs, and Ok False
            ' after it leads to the renumbering branch below.
            If Trim(NumInv.Text) = "" Then
                Ok = True
            Else
                Is_Older()
            End If

            If Ok = True Then
                ' The user is asked about posting only when Users_Check(12) is false and Send is
                ' not yet set; in every other case the document is posted. Without Users_Check(37)
                ' the answer counts as No, so the document is saved unposted.
                If Users_Check(12) = False And Send = False Then
                    If Users_Check(37) = True Then
                        ' Yes posts, No saves without posting, Cancel cancels the save.
                        i = MsgBox("هل تريد ترحيل المذكرة ؟", MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle)
                    Else
                        i = MsgBoxResult.No
                    End If

                    If i = MsgBoxResult.Cancel Then
                        Ok = False
                        Close_Net()
                        Exit Sub
                    Else
                        If i = MsgBoxResult.Yes Then
                            Send = True
                        Else
                            Send = False
                        End If
                    End If
                Else
                    Send = True
                End If

                If Ok = True Then
                    If Users_Check(15) = True Then
                        Ok = Is_Paid(NoInv, SCode.Text)
                    End If

                    If Ok = True Then
                        ' Ok is read again after SS_Save and Majed, so MSolM and Is_Save(13)
                        ' change only if it is still True at that point.
                        SS_Save()
                        Majed()
                        If Ok Then MSolM = Val(SolM.Text)
                        If Ok Then Is_Save(13) = True
                        NumInv.Focus()

                        If IsRef = True And Ok Then
                            Ref(1)
                            Ref(2)
                        End If
                    End If
                End If
            Else
                MsgBox("رقم الفاتورة المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle)
                ' Ok stays False so callers such as CmdNew_Click and CmdExit_Click do not carry on
                ' as if the document had been saved.
                Read_NumB_Stock_F(NoInv, NumB, NumInv.Text)
                NumInv.Focus()
                Ok = False
            End If
        End If

        Close_Net()

    End Sub

    ''' <summary>
    ''' Sets which commands are available from Users_CheckL flags. Saving is switched off when CPay
    ''' is -1 without Users_CheckL(60). Without Users_CheckL(0), it is also switched off when a
    ''' positive Users_Text03 is exceeded by the document's age in days. Print stays off while
    ''' NumRec is 0.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next

        If CPay = -1 And Users_CheckL(60) = False Then
            New_Edit(13) = False
        End If

        If Users_CheckL(0) = False And New_Edit(13) = True Then
            If Val(Users_Text03) > 0 Then
                Dim Dend As Date = SDate.Value
                ' The document day counts as the first day: a value of 3 on a document dated day
                ' 10 allows edits through day 12, and saving is disabled from day 13.
                Dend = DateAdd("D", Val(Users_Text03) - 1, Dend)
                If Now.Date > Dend Then New_Edit(13) = False
            End If
        End If

        CmdSave.Enabled = New_Edit(13)

        Audit.Enabled = Users_CheckL(56)

        CmdNew.Enabled = Users_CheckL(53)

        CmdPrint.Enabled = Users_CheckL(55)

        SP.Visible = Users_CheckL(56)

        EditAC.Enabled = Users_CheckL(2)
        Edit_E.Enabled = Users_CheckL(12)

        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)

        NumInv.ReadOnly = Not Users_CheckL(0)

        If NumRec = 0 Then
            CmdPrint.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Recomputes one row after cell Col was edited, skipping rows with a blank column 2, then
    ''' refreshes both totals. Users_Check(11) selects the quantity column: column 8 when true,
    ''' otherwise column 9, which is kept equal to column 7 × column 8.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next

        With DG

            If .Item(2, Row).Value <> "" Then
                ' For example, 4 in column 7 and 6 in column 8 give 24 in column 9. Editing column
                ' 9 instead divides back into column 8 when column 7 is non-zero.
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                End If

                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then
                    ' Editing the amount derives the unit price, taking out the line discount
                    ' when it is shown.
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                    ' With 10 in column 10, an amount of 90 over a quantity of 10 gives a price of
                    ' 90 / 10 / 0.9 = 10. The < 100 test keeps the divisor above zero.
                    If .Item(10, Row).Visible = True And Val(.Item(10, Row).Value) < 100 Then .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value) / (1 - Val(.Item(10, Row).Value) / 100), Users_Digits)
                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                    If .Item(10, Row).Visible = True And Val(.Item(10, Row).Value) < 100 Then .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value) / (1 - Val(.Item(10, Row).Value) / 100), Users_Digits)
                Else
                    ' Any other edit rebuilds the amount as quantity × price, less the column 10
                    ' percentage when that column is shown, so 10 × 10 less 10 percent gives 90.
                    If Users_Check(11) = True Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If

                    If .Item(10, Row).Visible = True Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                    End If
                End If

                SumNumbers(1, False)
                SumNumbers(2, False)
            End If
        End With

    End Sub

    ''' <summary>
    ''' Index 1 totals DG into the document fields. Any other Index totals DG2 into Maden, Daen and
    ''' Betwen, where Sam True counts only rows with a filled column 2. Balance is refreshed after
    ''' either pass.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer, ByVal Sam As Boolean)
        On Error Resume Next

        ' A call made while dano is False returns here, whether it comes from inside another call
        ' or during loading. dano is set back to True only at the end.
        If dano = False Then Exit Sub
        dano = False

        Dim QtyMaden As Double
        Dim i As Integer

        Dim OldMaden As Double
        Dim j As Integer

        If Index = 1 Then
            QtyMaden = 0

            Total.Text = 0
            SumNum.Text = 0
            SumKg.Text = 0

            SolNet.Text = 0
            MVAT = 0
            SumLines.Text = 0

            If DG.RowCount > 0 Then
                For i = 0 To DG.RowCount - 1
                    ' In the column 9 mode, column 7 is summed separately into QtyMaden and shown
                    ' after SumNum, for example "24 / 4".
                    If Users_Check(11) = True Then
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, i).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG.Item(8, i).Value) * Val(DG.Item(20, i).Value)
                    Else
                        QtyMaden = QtyMaden + Val(DG.Item(7, i).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(DG.Item(9, i).Value) * Val(DG.Item(20, i).Value)
                        SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, i).Value)
                    End If

                    ' Column 14 is the column 11 percentage of the amount. With Audit checked it
                    ' is added on top (115 at 15 gives 17.25); otherwise it is taken out of an
                    ' amount that already includes it (115 - 115 / 1.15 = 15).
                    If Audit.Checked Then
                        DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) * Val(DG.Item(11, i).Value) / 100, Users_Digits)
                    Else
                        DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) - Val(DG.Item(13, i).Value) / (1 + Val(DG.Item(11, i).Value) / 100), Users_Digits)
                    End If

                    MVAT = MVAT + Val(DG.Item(14, i).Value)
                    Total.Text = Val(Total.Text) + Val(DG.Item(13, i).Value)

                    If DG.Item(2, i).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                    DG.Rows(i).HeaderCell.Value = (i + 1).ToString
                Next

                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)

                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                If Not QtyMaden = 0 Then SumNum.Text = SumNum.Text & " / " & QtyMaden

                ' A non-zero Discount percentage overrides SolH; with a zero Discount, a typed
                ' SolH stays.
                If Not Val(Discount.Text) = 0 Then SolH.Text = Math.Round((Val(Total.Text) * Val(Discount.Text)) / 100, Users_Digits)

                ' MVAT shrinks by SolH's share of the total: Total 1000, SolH 100 and MVAT 150
                ' give 150 × 900 / 1000 = 135. The Total test avoids dividing by zero.
                If Not Val(SolH.Text) = 0 And Not Val(Total.Text) = 0 Then
                    MVAT = Math.Round(((Val(Total.Text) - Val(SolH.Text)) * MVAT) / Val(Total.Text), Users_Digits)
                Else
                    MVAT = Math.Round(MVAT, Users_Digits)
                End If

                If Users_Check(17) = False Then MVAT = 0
                If Users_EmpChk(87) = True Then MVAT = 0

                ' MVAT enters SolNet only with Audit checked, which is when column 14 was added on
                ' top of the amounts.
                If Audit.Checked = False Then
                    SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                Else
                    SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
                End If

                If TPay.Text = "نقدي" Then SolD.Text = SolNet.Text

                Ins_To_Flex2(True)
            End If

        Else
            OldMaden = 0

            Maden = 0
            Daen = 0
            Betwen = 0

            If Val(SolM.Text) = 0 Then SolM.Text = 1

            If DG2.RowCount > 0 Then
                For j = 0 To DG2.RowCount - 1

                    ' And binds before Or, so the test reads (Sam and column 2 filled) or not Sam.
                    If Sam = True And DG2.Item(2, j).Value <> "" Or Sam = False Then
                        ' Rows with no currency in column 6, no column 2, or the document currency
                        ' SMoney use SolM and get RMoney in column 8. Other rows use their own
                        ' rate from column 7.
                        If DG2.Item(6, j).Value = "" Or DG2.Item(2, j).Value = "" Or DG2.Item(6, j).Value = SMoney.Text Then
                            OldMaden = CDbl(SolM.Text)
                            DG2.Item(8, j).Value = RMoney.Text
                        Else
                            OldMaden = Val(DG2.Item(7, j).Value)
                        End If

                        ' With Users_Check(33), each amount is multiplied by its rate and the sum
                        ' is divided by SolM, so 100 at rate 2 with SolM 4 gives 50. Otherwise the
                        ' two steps are reversed.
                        If Users_Check(33) = True Then
                            Maden = Maden + Val(DG2.Item(0, j).Value) * OldMaden
                            Daen = Daen + Val(DG2.Item(1, j).Value) * OldMaden
                        Else
                            Maden = Maden + Val(DG2.Item(0, j).Value) / OldMaden
                            Daen = Daen + Val(DG2.Item(1, j).Value) / OldMaden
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

        Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), Users_Digits)

    End Sub

#End Region

#Region "Commands Action "

    ''' <summary>
    ''' Inserts a blank row below the current one and moves there in the same column; an empty grid
    ''' gets its first row at index 0.
    ''' </summary>
    Private Sub CmdInsert_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdInsert.Click
        On Error Resume Next

        If DG.RowCount = 0 Then
            DG.Rows.Insert(0)
            DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            DG.Rows.Insert(DG.CurrentRow.Index + 1)
            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If

    End Sub

    Private Sub CmdCopy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCopy.Click
        Cmd_Copy(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCut.Click
        If Cmd_Cut(DG, SDate) = True Then
            SumNumbers(1, False)
            SumNumbers(2, False)
        End If
    End Sub

    Private Sub CmdPast_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) = True Then
            SumNumbers(1, False)
            SumNumbers(2, False)
        End If
    End Sub

    Private Sub CmdDel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdDel.Click
        If DG.RowCount = 0 Then Exit Sub

        If MsgBox(LMessage(6), MsgBoxStyle.Critical Or MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            DG.Focus()
            SumNumbers(1, False)
            SumNumbers(2, False)
        End If
    End Sub

    ''' <summary>
    ''' Searches forward for a visible cell whose shown text contains SFind. It starts at the cell
    ''' right of the current one, then scans each later row from column 0; rows above are never
    ''' searched. SFind is kept so that F11 can find the next match.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdFind.Click
        If DG.RowCount = 0 Then Exit Sub

        SFind = InputBox(LMessage(21), STitle, SFind)

        If SFind <> "" Then
            Dim c As Integer = DG.CurrentCell.ColumnIndex + 1
            Dim i As Integer
            For i = DG.CurrentRow.Index To DG.RowCount - 1
                For c = c To DG.ColumnCount - 1
                    If Not DG.Columns(c).Visible Then
                        Continue For
                    Else
                        Ok = InStr(DG.Rows(i).Cells(c).FormattedValue, SFind) <> 0
                        If Ok Then
                            DG.CurrentCell = DG.Rows(i).Cells(c)
                            DG.Rows(i).Cells(c).Selected = True
                            DG.Focus()
                            Exit Sub
                        End If
                    End If
                Next c

                c = 0
                Application.DoEvents()
            Next i
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Rescales unit prices from MSolM to SolM, then rebuilds the amount and column 14. With
    ''' Users_Check(33) false, a price of 10 with MSolM 1 and SolM 3.75 becomes 37.5; with it true,
    ''' the ratio is inverted. MSolM then takes SolM, so a repeat click changes nothing.
    ''' </summary>
    Private Sub CmdCMoney_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdCMoney.Click
        On Error Resume Next

        If MsgBox(LMessage(22), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, STitle) = MsgBoxResult.No Then Exit Sub

        With DG
            Dim i As Integer
            For i = 0 To .RowCount - 1
                If Users_Check(33) = True Then
                    .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                Else
                    .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                End If

                If Users_Check(11) = True Then
                    .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                Else
                    .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                End If

                ' Column 14 is set here in its add-on form, and the SumNumbers call below
                ' recomputes it according to Audit.
                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
            Next

            MSolM = Val(SolM.Text)
            SumNumbers(1, False)
            SumNumbers(2, False)
        End With

    End Sub

End Class
