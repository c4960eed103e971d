' Saves the current invoice and keeps its row and invoice amounts consistent as cells change.
' S_Save rebuilds both total blocks with SumNumbers, checks the customer and invoice number, and
' asks about posting. It then calls SS_Save and Majed, and Ref afterwards when asked to. Sum_Qty
' recomputes one edited DG row and then calls SumNumbers. SumNumbers rebuilds Total, SumNum,
' SumKg, MVAT, SolNet and Balance from DG, and Maden, Daen and Betwen from DG2. NumRec and MSolM
' carry the current record and the rate from the last save into the other handlers.
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.SqlClient
Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

#Region "Majed"
    ''' <summary>
    ''' IsRef decides whether Ref(1) and Ref(2) run after a successful save; CmdSave_Click passes
    ''' True and CmdNew_Click passes False. Ok is the result that callers read, and CmdNew_Click
    ''' clears the form only if Ok is still True.
    ''' </summary>
    Private Sub S_Save(ByVal IsRef As Boolean)
        On Error Resume Next
        Open_Net()
        ' Both totals are rebuilt before any check so the saved figures match the rows. The second
        ' call passes True, so DG2 rows with an empty column 2 are left out of Maden and Daen.
        SumNumbers(1, False) : SumNumbers(2, True)

        ' A zero NumCode stops the save: Ok becomes False, focus goes to SCode and the connection
        ' is closed before leaving.
        If NumCode = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال الزبون", MsgBoxStyle.Exclamation, STitle) : Ok = False : SCode.Focus() : Close_Net() : Exit Sub
        End If
        ' An empty invoice number passes straight on. Otherwise Is_Older runs, and the Ok it
        ' leaves picks either the save path or the Else that asks Read_NumB_Stock_F for a number.
        If Trim(NumInv.Text) = "" Then Ok = True Else Is_Older()
        If Ok = True Then
            ' The posting question is asked only when Users_Check(12) is False and Send is not
            ' already True; otherwise Send is forced True.
            If Users_Check(12) = False And Send = False Then
                ' Without Users_Check(37), i is set to 7, the value of MsgBoxResult.No, so Send
                ' becomes False without a prompt.
                If Users_Check(37) = True Then
                    ' OkCancel (1) plus AbortRetryIgnore (2) gives 3, the YesNoCancel style, which
                    ' is why the result is compared with Cancel and Yes.
                    i = MsgBox("هل تريد ترحيل الفاتورة ؟", MsgBoxStyle.OkCancel + MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore, STitle)
                Else : i = 7
                End If
                If i = MsgBoxResult.Cancel Then
                    Ok = False : Close_Net() : Exit Sub
                End If
                If i = MsgBoxResult.Yes Then
                    Send = True
                Else : Send = False
                End If
            Else : Send = True
            End If
            If Ok = True Then
                ' With Users_Check(15) True, Is_Paid(NoInv, SCode.Text) can still veto the save
                ' through Ok.
                If Users_Check(15) = True Then : Ok = Is_Paid(NoInv, SCode.Text)
                End If
                If Ok = True Then
                    ' Ok is tested again after SS_Save and Majed, so MSolM, Is_Save(9) and Ref are
                    ' updated only while it stays True.
                    SS_Save() : Majed()
                    ' MSolM keeps the SolM rate at save time; CmdCMoney_Click later scales prices
                    ' by the ratio between SolM and this stored value.
                    If Ok Then MSolM = Val(SolM.Text) : Is_Save(9) = True : NumInv.Focus()
                    If IsRef = True And Ok Then
                        Ref(1) : Ref(2)
                    End If
                End If
            End If
        Else
            ' This branch is reached when Is_Older leaves Ok False. Read_NumB_Stock_F gets NumB
            ' and the current NumInv text, and Ok stays False so the user has to save again.
            MsgBox("رقم الفاتورة المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", MsgBoxStyle.Exclamation, STitle) : Read_NumB_Stock_F("0", NumB, NumInv.Text) : NumInv.Focus() : Ok = False
        End If
        ' Each path out of S_Save, including both early Exit Sub branches, closes the connection
        ' opened at the start.
        Close_Net()
    End Sub
    ''' <summary>
    ''' Decides whether the current invoice may still be edited, writes that into New_Edit(9), and
    ''' sets the toolbar controls from the Users_CheckL and Users_EmpChk permissions.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        ' When CPay is -1, edit rights are removed unless Users_CheckL(70) is True.
        If CPay = -1 And Users_CheckL(70) = False Then New_Edit(9) = False
        ' The day-count lockout applies only without Users_CheckL(0) and while New_Edit(9) is
        ' still True.
        If Users_CheckL(0) = False And New_Edit(9) = True Then
            If Val(Users_Text03) > 0 Then
                Dim Dato As Date = Me.SDate.Value
                ' The invoice stays editable through SDate plus Users_Text03 minus one day. For
                ' example, SDate on day 10 with a value of 3 allows edits through day 12 and
                ' refuses them from day 13.
                Dato = DateAdd("D", Val(Users_Text03) - 1, Dato) : If Now.Date > Dato Then New_Edit(9) = False
            End If
        End If
        ' CmdSave follows the outcome of the checks above; the other controls depend only on
        ' permissions.
        CmdSave.Enabled = New_Edit(9) : Audit.Enabled = Users_CheckL(66) : CmdNew.Enabled = Users_CheckL(63)
        CmdPrint.Enabled = Users_CheckL(65) : SP.Visible = Users_CheckL(66) : CmdBillPrint.Enabled = Users_CheckL(65)
        EditAC.Enabled = Users_EmpChk(12) : Edit_E.Enabled = Users_CheckL(12) : Move_E.Enabled = Users_CheckL(161)
        ' Assigning 0 to Enabled gives False, so printing is off while NumRec is 0.
        MoveAC.Enabled = Users_CheckL(153) : NumInv.ReadOnly = Not Users_CheckL(0) : If NumRec = 0 Then CmdPrint.Enabled = 0
    End Sub
#End Region
    ''' <summary>
    ''' Maden holds the debit total from the last SumNumbers(2) pass. NumRec is set by navigation
    ''' and reset to 0 by CmdNew_Click.
    ''' </summary>
    Dim Maden As Double : Dim NumRec As Integer
    ''' <summary>
    ''' Recomputes row Row after column Col was edited, then refreshes both totals. Users_Check(11)
    ''' chooses the layout: when True, column 8 is the count priced by column 12; when False, column
    ''' 9 is, and it equals column 7 × column 8.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            ' Rows whose column 2 is empty are skipped entirely, including the totals refresh.
            If .Item(2, Row).Value <> "" Then
                'الكمية والمجموع
                If (Col = 7 Or Col = 8) And Users_Check(11) = False Then 'المجموع ✔
                    ' Editing 7 or 8 sets 9 = 7 × 8; for example 4 × 2.5 gives 10. Editing 9
                    ' back-solves 8 = 9 / 7, and this is skipped when 7 is zero.
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                End If
                'سعر السوق والمجموع سابعاً
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And Users_Check(11) = True Then 'المجموع ✔
                    ' Editing column 13 back-solves the price in column 12 by dividing by the
                    ' count column of the active layout. When that divisor is zero, control falls
                    ' to the Else below.
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Users_Check(11) = False Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    ' Any other column rebuilds 13 = count × 12 and then takes off column 10 as a
                    ' percentage while that column is shown. For example, 10 × 3 = 30 with 5 in
                    ' column 10 gives 28.5.
                    If Users_Check(11) = True Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits) : End If
                    If .Item(10, Row).Visible = True Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                    End If
                End If
                ' With Users_Check(19) True, a positive column 8 edit in one layout, or a positive
                ' 7/9 change in the other, hands NumRec, DG and SCode to Add_Free_Item or
                ' Add_Free_Item11.
                If Users_Check(19) = True And Val(.Item(8, Row).Value) > 0 And Col = 8 And Users_Check(11) = True Then
                    Add_Free_Item(NumRec, DG, Me.SCode.Text)
                ElseIf Users_Check(19) = True And (Col = 7 Or Col = 8 Or Col = 9) And (Val(.Item(7, Row).Value) > 0 Or Val(.Item(9, Row).Value) > 0) And Users_Check(11) = False Then
                    Add_Free_Item11(NumRec, DG, Me.SCode.Text)
                End If
                ' The 0 converts to False, so every DG2 row counts in the second pass.
                Me.SumNumbers(1, 0) : Me.SumNumbers(2, 0)
            End If
        End With
    End Sub
    ''' <summary>
    ''' Index 1 rebuilds the invoice totals from DG, and Index 2 rebuilds Maden, Daen and Betwen
    ''' from DG2. Sam = True limits Index 2 to rows with a non-empty column 2. Balance is refreshed
    ''' on every call that passes the dano guard.
    ''' </summary>
    Private Sub SumNumbers(ByVal Index As Integer, Optional ByVal Sam As Boolean = False)
        On Error Resume Next
        ' dano is cleared while the work runs and set back at the end. A call arriving while it is
        ' False does nothing, so nested calls are ignored.
        If dano = True Then
            dano = False
            Dim Qty1 As Double = 0, j As Integer, x As Integer
            Select Case Index
                Case 1
                    ' Every output is zeroed first, so repeated calls never accumulate.
                    Total.Text = 0 : SumNum.Text = 0 : SumKg.Text = 0 : SolNet.Text = 0 : MVAT = 0 : SumLines.Text = 0 : Qty1 = 0

                    If DG.RowCount > 0 Then
                        For j = 0 To DG.RowCount - 1
                            ' In one layout SumNum adds column 8. In the other, SumNum adds column
                            ' 9 and Qty1 adds column 7 separately. SumKg multiplies the same count
                            ' by column 20.
                            If Users_Check(11) = True Then
                                SumNum.Text = Val(SumNum.Text) + Val(DG.Item(8, j).Value)
                                SumKg.Text = Val(SumKg.Text) + Val(DG.Item(8, j).Value) * Val(DG.Item(20, j).Value)
                            Else
                                Qty1 = Qty1 + Val(DG.Item(7, j).Value)
                                SumKg.Text = Val(SumKg.Text) + Val(DG.Item(9, j).Value) * Val(DG.Item(20, j).Value)
                                SumNum.Text = Val(SumNum.Text) + Val(DG.Item(9, j).Value)
                            End If
                            ' With Audit checked, column 11 is a rate added on top: 14 = 13 × 11 /
                            ' 100. Otherwise column 13 already includes it, and 14 = 13 − 13 / (1
                            ' + 11/100). For example, 13 = 115 and 11 = 15 give 17.25 with Audit
                            ' checked and 15 without it.
                            If Audit.Checked = True Then
                                DG.Item(14, j).Value = Math.Round(Val(DG.Item(13, j).Value) * Val(DG.Item(11, j).Value) / 100, Users_Digits)
                            Else
                                DG.Item(14, j).Value = Math.Round(Val(DG.Item(13, j).Value) - Val(DG.Item(13, j).Value) / (1 + Val(DG.Item(11, j).Value) / 100), Users_Digits)
                            End If
                            MVAT = MVAT + Val(DG.Item(14, j).Value)
                            Total.Text = Val(Total.Text) + Val(DG.Item(13, j).Value)
                            ' SumLines counts only rows with a non-empty column 2, although the
                            ' sums include every row; row headers are renumbered from 1.
                            If DG.Item(2, j).Value <> "" Then SumLines.Text = Val(SumLines.Text) + 1
                            DG.Rows(j).HeaderCell.Value = (j + 1).ToString
                        Next
                        SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                        Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                        SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                        ' When column 7 was used, SumNum shows both sums, for example "12.5 / 4".
                        If Qty1 <> 0 Then SumNum.Text = SumNum.Text & " / " & Qty1
                        ' A non-zero Discount percentage overwrites SolH; with Discount 0, any
                        ' SolH value already entered is kept.
                        If Val(Me.Discount.Text) <> 0 Then Me.SolH.Text = Math.Round(Val(Me.Total.Text) * Val(Me.Discount.Text) / 100, Users_Digits)
                        If Val(Me.SolH.Text) <> 0 And Val(Me.Total.Text) <> 0 Then
                            ' MVAT is scaled to the share of Total left after SolH. For example,
                            ' Total 200, SolH 20 and MVAT 30 give 27.
                            MVAT = Math.Round(((Val(Me.Total.Text) - Val(Me.SolH.Text)) * MVAT) / Val(Me.Total.Text), Users_Digits)
                        Else : MVAT = Math.Round(MVAT, Users_Digits)
                        End If
                        If Users_Check(17) = False Then MVAT = 0
                        ' MVAT is added to SolNet only with Audit checked, because otherwise the
                        ' tax is already inside Total.
                        If Me.Audit.Checked = False Then
                            SolNet.Text = Math.Round(Val(Total.Text) - Val(Me.SolH.Text) + Val(SolOther.Text), Users_Digits)
                        Else : SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(Me.SolH.Text) + Val(SolOther.Text), Users_Digits)
                        End If
                        If Me.TPay.Text = "نقدي" Then Me.SolD.Text = Me.SolNet.Text
                        Ins_To_Flex2(1)
                    End If
                Case 2
                    Dim Price2 As Double = 0
                    Maden = 0 : Daen = 0 : Betwen = 0
                    ' A zero or blank SolM becomes 1 so that the divisions below never divide by
                    ' zero.
                    If Val(SolM.Text) = 0 Then SolM.Text = 1
                    If DG2.RowCount > 0 Then
                        For x = 0 To DG2.RowCount - 1
                            ' And binds tighter than Or here: when Sam is True only rows with
                            ' column 2 filled count, and when Sam is False every row counts.
                            If Sam = True And DG2.Item(2, x).Value <> "" Or Sam = False Then
                                ' Rows with an empty column 6 or column 2, or with column 6 equal
                                ' to SMoney, use SolM as their rate and get RMoney in column 8.
                                ' Other rows use column 7 and fall back to SolM when it is zero.
                                If DG2.Item(6, x).Value = "" Or DG2.Item(2, x).Value = "" Or DG2.Item(6, x).Value = Me.SMoney.Text Then
                                    Price2 = SolM.Text : DG2.Item(8, x).Value = Me.RMoney.Text
                                Else
                                    Price2 = Val(DG2.Item(7, x).Value)
                                    If Price2 = 0 Then Price2 = Val(SolM.Text)
                                End If
                                ' Users_Check(33) sets the direction: rates multiply and the sum
                                ' is then divided by SolM, or rates divide and the sum is then
                                ' multiplied by SolM. For example, in divide mode 3000 at rate
                                ' 1500 with SolM 1 gives 2.
                                If Users_Check(33) = True Then
                                    Maden += Val(DG2.Item(0, x).Value) * Price2
                                    Daen += Val(DG2.Item(1, x).Value) * Price2
                                Else
                                    Maden += Val(DG2.Item(0, x).Value) / Price2
                                    Daen += Val(DG2.Item(1, x).Value) / Price2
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
                        ' Betwen is the absolute gap between Maden and Daen, so it is never
                        ' negative.
                        Betwen = Math.Round(Math.Abs(Maden - Daen), Users_Digits)
                    End If
            End Select

            dano = True
            ' Balance uses whatever SolNet was last computed, even on an Index 2 call.
            Balance.Text = Math.Round(Val(SolNet.Text) - Val(SolPay.Text), Users_Digits)
        End If
    End Sub
    ''' <summary>
    ''' Inserts a row below the current one and moves to it while keeping the column; an empty DG
    ''' gets row 0 at column 0.
    ''' </summary>
    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        If DG.RowCount = 0 Then
            DG.Rows.Insert(0) : DG.CurrentCell = DG.Rows(0).Cells(0)
        Else
            DG.Rows.Insert(DG.CurrentRow.Index + 1) : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
        End If
    End Sub
    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Cmd_Copy(DG, SDate)
    End Sub
    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' Totals are refreshed only when Cmd_Cut reports True; the same holds for Cmd_Past below.
        If Cmd_Cut(DG, SDate) = True Then Me.SumNumbers(1, 0) : Me.SumNumbers(2, 0)
    End Sub
    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) = True Then Me.SumNumbers(1, 0) : Me.SumNumbers(2, 0)
    End Sub
    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        ' An empty DG does nothing; otherwise the current row is removed only after a Yes.
        If DG.RowCount = 0 Then
        ElseIf MsgBox(LMessage(6), MsgBoxStyle.Critical + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index) : DG.Focus() : Me.SumNumbers(1, 0) : Me.SumNumbers(2, 0)
        End If
    End Sub
    ''' <summary>
    ''' Searches forward, starting one cell right of the current cell and going row by row, for
    ''' SFind inside the formatted text of visible cells. The search does not wrap. For example,
    ''' from row 2, column 4, it checks row 2 from column 5, then row 3 from column 0.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        Dim k, t, x As Integer
        If DG.RowCount = 0 Then Exit Sub
        ' SFind offers the last search text as the default, and an empty answer or Cancel stops.
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind = "" Then Exit Sub
        k = DG.CurrentCell.ColumnIndex + 1
        For t = DG.CurrentRow.Index To DG.RowCount - 1
            For x = k To DG.ColumnCount - 1
                If DG.Columns(x).Visible = False Then
                Else
                    Ok = InStr(DG.Rows(t).Cells(x).FormattedValue, SFind) <> 0
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(t).Cells(x) : DG.Focus() : Exit Sub
                    End If
                End If
            Next
            ' k returns to 0 so later rows are searched from the first column; DoEvents keeps the
            ' form responsive on long grids.
            k = 0 : Application.DoEvents()
        Next
    End Sub
    ''' <summary>
    ''' After confirmation, converts every price in column 12 from the MSolM rate to the current
    ''' SolM, rebuilds 13 and 14, then stores SolM in MSolM so a second run does not scale twice.
    ''' For example, with Users_Check(33) True, 100 × 1500 / 1000 gives 150.
    ''' </summary>
    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        On Error Resume Next
        If MsgBox(LMessage(22), MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
            Dim i As Integer
            For i = 0 To DG.RowCount - 1
                If Users_Check(33) = True Then 'استدلالي
                    DG.Item(12, i).Value = Math.Round(Val(DG.Item(12, i).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                Else : DG.Item(12, i).Value = Math.Round(Val(DG.Item(12, i).Value) * (Val(SolM.Text) / MSolM), Users_Digits) 'سيولي
                End If
                If Users_Check(11) = True Then : DG.Item(13, i).Value = Math.Round(Val(DG.Item(8, i).Value) * Val(DG.Item(12, i).Value), Users_Digits)
                Else : DG.Item(13, i).Value = Math.Round(Val(DG.Item(9, i).Value) * Val(DG.Item(12, i).Value), Users_Digits) 'سيولي
                End If
                ' The line discount is applied here only while column 10 is shown.
                If DG.Item(10, i).Visible = True Then DG.Item(13, i).Value = Math.Round(Val(DG.Item(13, i).Value) - Val(DG.Item(13, i).Value) * Val(DG.Item(10, i).Value) / 100, Users_Digits)
                ' Column 14 always uses the add-on formula here; the SumNumbers(1) call right
                ' after rewrites it according to Audit.
                DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) * Val(DG.Item(11, i).Value) / 100, Users_Digits) 'القيمة المضافة
            Next : Me.MSolM = Val(SolM.Text) : Me.SumNumbers(1, 0) : Me.SumNumbers(2, 0) : End If
    End Sub
End Class
