' Keeps DG's line amounts and the form totals consistent, saves the document and handles the
' toolbar buttons that edit rows. S_Save recalculates with SumNumbers and refuses to save without
' a NumCode. It checks an entered number through Is_Older and, if Ok is still set, calls SS_Save
' and then Majed, which sets which controls are enabled. Edits to a single row go through Sum_Qty,
' which derives column 13 and then calls SumNumbers to rebuild Total, SumNum, SumKg, SumLines,
' MVAT and SolNet over every row. The buttons that remove, paste or rescale rows call SumNumbers
' afterwards.
Imports System.Data.OleDb
Imports System.Data.SqlClient

Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

#Region "Save"
    '=============================
    Private Sub S_Save(ByVal IsRef As Boolean)
        ' With On Error Resume Next a failing step does not stop the routine, so Close_Net at the
        ' end is still reached.
        On Error Resume Next
        Call Open_Net()
        ' Totals are recomputed first, so the values on the form are current when SS_Save runs.
        Call SumNumbers()
        ' A NumCode of zero blocks saving: Ok is set False and focus moves to SCode.
        If NumCode = 0 Then
            MsgBox("لا تستطيع التخزين والترحيل دون إدخال المورد", vbExclamation, STitle)
            Ok = False
            SCode.Focus()
        Else
            ' An empty number skips Is_Older and counts as valid; otherwise the shared Ok flag is
            ' tested after Is_Older.
            If Trim(NumInv.Text) = "" Then
                Ok = True
            Else
                Call Is_Older()
            End If
            If Ok = True Then
                Call SS_Save()
                Call Majed()
                ' MSolM and Is_Save(4) change only if Ok is still True after SS_Save. MSolM
                ' records the SolM of the saved document, and CmdCMoney later rescales prices by
                ' the ratio between it and the current SolM.
                If Ok Then MSolM = Val(SolM.Text)
                If Ok Then Is_Save(4) = True
                NumInv.Focus()
            Else
                ' When the number check fails, Read_NumB_Stock_F is called with "4", NumB and the
                ' current number, and Ok stays False. Ref runs only when IsRef is True.
                MsgBox("رقم الطلب المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد", vbExclamation, STitle)
                Call Read_NumB_Stock_F("4", NumB, NumInv.Text)
                NumInv.Focus()
                Ok = False
                If IsRef Then
                    Call Ref()
                End If
            End If
        End If
        Call Close_Net()
    End Sub
    Private Sub Majed()
        On Error Resume Next
        ' Unless Users_CheckL(0) is set, editing closes once the document date is too old. The
        ' last allowed day is SDate plus Users_Text03 minus 1: with SDate on the 1st and a value
        ' of 3, the 1st to the 3rd pass and New_Edit(4) turns off from the 4th. A value of zero or
        ' less disables the limit.
        If Users_CheckL(0) = False And New_Edit(4) = True And Not Val(Users_Text03) <= 0 Then
            Dim M As Date = SDate.Value
            M = DateAdd("D", Val(Users_Text03) - 1, M)
            Dim N As Date = Now
            If N.Date > M Then
                New_Edit(4) = False
            End If
        End If

        ' Control states follow New_Edit(4) and the Users_CheckL flags; NumInv can be edited only
        ' when Users_CheckL(0) is set.
        CmdSave.Enabled = New_Edit(4)
        Audit.Enabled = Users_CheckL(118)
        CmdNew.Enabled = Users_CheckL(113)
        CmdPrint.Enabled = Users_CheckL(115)
        SP.Visible = Users_CheckL(116)
        CmdInv.Enabled = New_Edit(4)
        EditAC.Enabled = Users_CheckL(2)
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
        MoveAC.Enabled = Users_CheckL(153)
        NumInv.ReadOnly = Not (Users_CheckL(0))
        ' With NumRec zero, CmdPrint and CmdInv stay disabled whatever the flags say.
        If NumRec = 0 Then
            CmdPrint.Enabled = False
        End If
        If NumRec = 0 Then
            CmdInv.Enabled = False
        End If
    End Sub
#End Region
    ''' <summary>
    ''' Recomputes one row after column Col changed, and only when the row has a code in column 2.
    ''' Without Users_Check(11), editing column 7 or 8 sets 9 = 7 × 8, and editing 9 sets 8 = 9 / 7
    ''' unless column 7 is zero; e.g. 36 over 3 gives 12.
    ''' </summary>
    Private Sub Sum_Qty(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If .Item(2, Row).Value <> "" Then
                If (Col = 7 Or Col = 8) And Not (Users_Check(11)) Then
                    .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 9 And Val(.Item(7, Row).Value) <> 0 And Not (Users_Check(11)) Then
                    .Item(8, Row).Value = Math.Round(Val(.Item(9, Row).Value) / Val(.Item(7, Row).Value), Users_Digits)
                End If
                ' Editing the amount in column 13 derives the price in column 12 by dividing by
                ' column 8 or 9, depending on the layout; e.g. 100 over 4 gives 25. If that
                ' divisor is zero, the Else branch runs and replaces column 13 with price times
                ' that column.
                If Col = 13 And Val(.Item(8, Row).Value) <> 0 And (Users_Check(11)) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(8, Row).Value), Users_Digits)
                ElseIf Col = 13 And Val(.Item(9, Row).Value) <> 0 And Not (Users_Check(11)) Then
                    .Item(12, Row).Value = Math.Round(Val(.Item(13, Row).Value) / Val(.Item(9, Row).Value), Users_Digits)
                Else
                    If Users_Check(11) Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    Else
                        .Item(13, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    End If
                    ' A visible column 10 is applied as a percentage off column 13, e.g. 200 with
                    ' 5 becomes 190.
                    If .Item(10, Row).Visible Then
                        .Item(13, Row).Value = Math.Round(Val(.Item(13, Row).Value) - Val(.Item(13, Row).Value) * Val(.Item(10, Row).Value) / 100, Users_Digits)
                    End If
                End If
                Call SumNumbers()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Rebuilds every total from all rows of DG. dano is False while a recalculation runs, so a
    ''' nested call returns at once; it is set back to True at the end.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next
        Dim NumPack As Double
        Dim i As Integer
        NumPack = 0
        If dano = False Then
            Exit Sub
        End If
        dano = False
        Total.Text = 0
        SumLines.Text = 0
        SumNum.Text = 0
        SolNet.Text = 0
        MVAT = 0
        SumKg.Text = 0
        With DG
            If .RowCount > 0 Then
                For i = 0 To .RowCount - 1
                    ' The Users_Check(11) layout sums column 8. The other layout sums column 9 and
                    ' adds column 7 into NumPack. SumKg adds that summed column times column 20.
                    If Users_Check(11) Then
                        SumNum.Text = Val(SumNum.Text) + Val(.Item(8, i).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(.Item(8, i).Value) * Val(.Item(20, i).Value)
                    Else
                        NumPack += Val(.Item(7, i).Value)
                        SumKg.Text = Val(SumKg.Text) + Val(.Item(9, i).Value) * Val(.Item(20, i).Value)
                        SumNum.Text = Val(SumNum.Text) + Val(.Item(9, i).Value)
                    End If

                    ' Column 14 is the line VAT. With Audit checked it is added on top: 100 at 15
                    ' gives 15. Otherwise it is taken out of an amount that includes it: 115 − 115
                    ' / 1.15 gives 15.
                    If Audit.Checked Then
                        DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) * Val(DG.Item(11, i).Value) / 100, Users_Digits)
                    Else
                        DG.Item(14, i).Value = Math.Round(Val(DG.Item(13, i).Value) - Val(DG.Item(13, i).Value) / (1 + Val(DG.Item(11, i).Value) / 100), Users_Digits)
                    End If
                    MVAT = MVAT + Val(DG.Item(14, i).Value)
                    Total.Text = Val(Total.Text) + Val(DG.Item(13, i).Value)
                    ' Only rows with a code count in SumLines, but every row adds to the sums.
                    If .Item(2, i).Value <> "" Then
                        SumLines.Text = Val(SumLines.Text) + 1
                    End If
                    ' Row headers are renumbered from 1 on every pass, so they stay in order after
                    ' inserts and deletes.
                    .Rows(i).HeaderCell.Value = (i + 1).ToString
                Next
                SumKg.Text = Math.Round(Val(SumKg.Text), Users_Digits)
                Total.Text = Math.Round(Val(Total.Text), Users_Digits)
                SumNum.Text = Math.Round(Val(SumNum.Text), Users_Digits)
                ' When column 7 has values, SumNum shows both sums, e.g. 36 / 3.
                If NumPack <> 0 Then
                    SumNum.Text = SumNum.Text + " / " & NumPack
                End If
                ' A non-zero Discount percentage overwrites SolH; with zero, whatever SolH already
                ' holds is used.
                If Val(Discount.Text) <> 0 Then
                    SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
                End If
                ' MVAT is scaled to the discounted total: Total 200, SolH 20 and MVAT 30 give 180
                ' × 30 / 200 = 27.
                If Val(SolH.Text) <> 0 And Val(Total.Text) <> 0 Then
                    MVAT = Math.Round((Val(Total.Text) - Val(SolH.Text)) * MVAT / Val(Total.Text), Users_Digits)
                Else
                    MVAT = Math.Round(MVAT, Users_Digits)
                End If
                ' Without Users_Check(17), MVAT is zero and no VAT reaches SolNet.
                If Not Users_Check(17) Then
                    MVAT = 0
                End If
                ' Unchecked Audit matches the included-VAT calculation above, so SolNet is Total
                ' minus SolH; checked adds MVAT on top.
                If Not (Audit.Checked) Then
                    SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text), Users_Digits)
                Else
                    SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text), Users_Digits)
                End If
            End If
        End With
        dano = True
    End Sub
#Region "Buttom"
    ''' <summary>
    ''' Inserts an empty row below the current one, or row 0 on an empty grid; totals are not
    ''' recalculated here.
    ''' </summary>
    Private Sub CmdInsert_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdInsert.Click
        On Error Resume Next
        With DG
            If .RowCount = 0 Then
                .Rows.Insert(0)
                .CurrentCell = .Rows(0).Cells(0)
            Else
                .Rows.Insert(.CurrentRow.Index + 1)
                ' The insert is below the current row, so its index is unchanged and Index + 1 is
                ' the new row, kept in the same column.
                .CurrentCell = .Rows(.CurrentRow.Index + 1).Cells(.CurrentCell.ColumnIndex)
            End If
        End With
    End Sub

    Private Sub CmdCopy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCopy.Click
        Call Cmd_Copy(DG, SDate)
    End Sub

    Private Sub CmdCut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCut.Click
        ' Totals are rebuilt only when Cmd_Cut returns True; CmdPast follows the same pattern with
        ' Cmd_Past.
        If Cmd_Cut(DG, SDate) Then
            Call SumNumbers()
        End If
    End Sub

    Private Sub CmdPast_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPast.Click
        If Cmd_Past(DG, True) Then
            Call SumNumbers()
        End If
    End Sub

    Private Sub CmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdDel.Click
        ' Deletes only the current row, after confirmation.
        If DG.RowCount = 0 Then Exit Sub
        If MsgBox(LMessage(6), vbYesNo + vbCritical, STitle) = vbYes Then
            DG.Rows.RemoveAt(DG.CurrentRow.Index)
            Call SumNumbers()
            DG.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Searches the visible cells for SFind, starting just right of the current cell and going row
    ''' by row to the end without wrapping. SFind keeps the last text as the default for the next
    ''' prompt.
    ''' </summary>
    Private Sub CmdFind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdFind.Click
        If DG.RowCount = 0 Then
            Exit Sub
        End If
        SFind = InputBox(LMessage(21), STitle, SFind)
        If SFind <> "" Then
            Dim i As Integer
            i = DG.CurrentCell.ColumnIndex + 1
            For ii As Integer = DG.CurrentRow.Index To DG.RowCount - 1
                For i = i To DG.ColumnCount - 1
                    If Not DG.Columns(i).Visible Then
                        Continue For
                    End If
                    ' InStr returns a 1-based position, so any non-zero result tests as found.
                    Ok = InStr(DG.Rows(ii).Cells(i).FormattedValue, SFind)
                    If Ok Then
                        DG.CurrentCell = DG.Rows(ii).Cells(i)
                        DG.Rows(ii).Cells(i).Selected = True
                        DG.Focus()
                        Exit Sub
                    End If
                Next i
                ' Rows after the first are scanned from column 0.
                i = 0
                Application.DoEvents()
            Next ii
        End If
    End Sub

    ''' <summary>
    ''' Rescales every unit price by the ratio between the saved SolM (MSolM) and the current one:
    ''' price × MSolM / SolM with Users_Check(33), otherwise price × SolM / MSolM; e.g. 10 with
    ''' MSolM 1 and SolM 3.75 gives 37.5 in the second case. Column 10 is applied whether visible or
    ''' not. SumNumbers then rewrites column 14 according to Audit.
    ''' </summary>
    Private Sub CmdCMoney_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdCMoney.Click
        On Error Resume Next
        Dim i As Integer
        If MsgBox(LMessage(22), vbYesNo + vbQuestion, STitle) = vbYes Then
            With DG
                For i = 0 To .RowCount - 1
                    If Users_Check(33) Then
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (MSolM / Val(SolM.Text)), Users_Digits)
                    Else
                        .Item(12, i).Value = Math.Round(Val(.Item(12, i).Value) * (Val(SolM.Text) / MSolM), Users_Digits)
                    End If
                    If Users_Check(11) Then
                        .Item(13, i).Value = Math.Round(Val(.Item(8, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    Else
                        .Item(13, i).Value = Math.Round(Val(.Item(9, i).Value) * Val(.Item(12, i).Value), Users_Digits)
                    End If
                    .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                    .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                Next
                ' Updating MSolM makes a second press with the same SolM a ratio of 1, leaving
                ' prices unchanged.
                MSolM = Val(SolM.Text)
                Call SumNumbers()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Multiplies each row's quantity column by the typed factor, which CInt rounds (2.6 becomes
    ''' 3). Zero or non-numeric input does nothing, and rows whose quantity is zero are skipped.
    ''' </summary>
    Private Sub CmdQty_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdQty.Click
        On Error Resume Next
        Dim i As Integer
        If DG.RowCount > 0 Then
            j = CInt(Val(InputBox(LMessage(23), STitle, "1")))
            If j <> 0 Then
                With DG
                    For i = 0 To .RowCount - 1
                        If Val(.Item(8, i).Value) <> 0 And Users_Check(11) Then
                            .Item(8, i).Value = Val(.Item(8, i).Value) * j
                            ' With a price, the amount is rebuilt from it. Without one, the price
                            ' is derived from the existing amount, e.g. 50 over a new quantity of
                            ' 10 gives 5.
                            If Val(.Item(12, i).Value) <> 0 Then
                                .Item(13, i).Value = Val(.Item(8, i).Value) * Val(.Item(12, i).Value)
                                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(8, i).Value) <> 0 Then
                                    .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(8, i).Value), Users_Digits)
                                End If
                            End If
                            ' When Users_Check(19) is set and NoInv equals this literal,
                            ' Add_Free_Item runs once per scaled row; the other layout calls
                            ' Add_Free_Item11 instead.
                            If Users_Check(19) And NoInv = "طلب بيع" Then
                                Call Add_Free_Item(NumRec, DG, SCode.Text)
                            End If
                        ElseIf Val(.Item(7, i).Value) <> 0 And Not Users_Check(11) Then
                            .Item(7, i).Value = Val(.Item(7, i).Value) * j
                            ' In this layout column 9 is rebuilt from the scaled column 7 before
                            ' the amount uses it.
                            .Item(9, i).Value = Math.Round(Val(.Item(7, i).Value) * Val(.Item(8, i).Value), Users_Digits)
                            If Val(.Item(12, i).Value) <> 0 Then
                                .Item(13, i).Value = Val(.Item(9, i).Value) * Val(.Item(12, i).Value)
                                .Item(13, i).Value = Math.Round(Val(.Item(13, i).Value) - Val(.Item(13, i).Value) * Val(.Item(10, i).Value) / 100, Users_Digits)
                                .Item(14, i).Value = Math.Round(Val(.Item(13, i).Value) * Val(.Item(11, i).Value) / 100, Users_Digits)
                            Else
                                If Val(.Item(9, i).Value) <> 0 Then
                                    .Item(12, i).Value = Math.Round(Val(.Item(13, i).Value) / Val(.Item(9, i).Value), Users_Digits)
                                End If
                            End If
                            If Users_Check(19) And NoInv = "طلب بيع" Then
                                Call Add_Free_Item11(NumRec, DG, SCode.Text)
                            End If
                        End If
                    Next
                    Call SumNumbers()
                End With
            End If
        End If
    End Sub
#End Region

End Class
