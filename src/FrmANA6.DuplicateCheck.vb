' Handles three jobs for this form: enabling buttons and showing or hiding field groups by the
' flags Users_CheckL returns for fixed indexes, totalling column 8 of DG2 into one quantity field
' and deriving the other through NumType, and checking that the item code and both serials are not
' used by another Stock_A row. Majed and Is_Older both read the form's NumRec, the first to decide
' whether record-level buttons apply and the second to tell the current record apart from others.
' Is_Older reports only through the form-level Ok, Oky1 and Oky2 flags. Each of its database
' branches reuses one shared command object per provider and clears its parameters before and
' after each query, so no parameter from one query reaches the next.
Partial Public Class FrmANA6
    Inherits System.Windows.Forms.Form

    '------------------------------------------------------
    Private Sub Majed()
        ' Resume Next lets every later line still run when one lookup or control access fails, so
        ' a failure leaves only that control's state unchanged.
        On Error Resume Next
        ' Save and New depend only on these flags, not on NumRec, so they keep their state even
        ' when no record is loaded.
        CmdSave.Enabled = New_Edit(3)
        CmdNew.Enabled = Users_CheckL(13)
        ' Record-level buttons need a loaded record: with NumRec zero or less, all six are
        ' disabled whatever the user's flags are.
        If NumRec > 0 Then
            CmdBar1.Enabled = True
            CmdBar2.Enabled = True
            CmdPrint.Enabled = Users_CheckL(15)
            CmdPrice.Enabled = Users_CheckL(0)
            CmdMove.Enabled = Users_CheckL(161)
            CmdBarCode.Enabled = Users_CheckL(15)
        Else
            CmdBar1.Enabled = False
            CmdBar2.Enabled = False
            CmdPrint.Enabled = False
            CmdPrice.Enabled = False
            CmdMove.Enabled = False
            CmdBarCode.Enabled = False
        End If
        '***********************************************************************
        Sale01.Visible = Users_CheckL(18) : Sale02.Visible = Users_CheckL(18) : Sale03.Visible = Users_CheckL(18) : Sale04.Visible = Users_CheckL(18) : Sale05.Visible = Users_CheckL(18) : Sale06.Visible = Users_CheckL(18)
        ' Every Sale field and label follows the single flag 18, so the whole group is shown or
        ' hidden together.
        Sale11.Visible = Users_CheckL(18) : Sale12.Visible = Users_CheckL(18) : Sale13.Visible = Users_CheckL(18) : Sale14.Visible = Users_CheckL(18) : Sale15.Visible = Users_CheckL(18) : Sale16.Visible = Users_CheckL(18)
        LSale1.Visible = Users_CheckL(18) : OSale1.Visible = Users_CheckL(18) : WSale1.Visible = Users_CheckL(18) : ASale1.Visible = Users_CheckL(18)
        LSale2.Visible = Users_CheckL(18) : OSale2.Visible = Users_CheckL(18) : WSale2.Visible = Users_CheckL(18) : ASale2.Visible = Users_CheckL(18)
        '----------------
        Pur01.Visible = Users_CheckL(17) : Pur02.Visible = Users_CheckL(17) : Pur03.Visible = Users_CheckL(17) : Pur04.Visible = Users_CheckL(17) : Pur05.Visible = Users_CheckL(17) : Pur06.Visible = Users_CheckL(17)
        Pur11.Visible = Users_CheckL(17) : Pur12.Visible = Users_CheckL(17) : Pur13.Visible = Users_CheckL(17) : Pur14.Visible = Users_CheckL(17) : Pur15.Visible = Users_CheckL(17) : Pur16.Visible = Users_CheckL(17)
        PurF11.Visible = Users_CheckL(17) : PurF12.Visible = Users_CheckL(17) : PurF21.Visible = Users_CheckL(17) : PurF22.Visible = Users_CheckL(17)
        ' SolRet follows flag 0, the same flag that gates CmdPrice.
        SolRet.Visible = Users_CheckL(0)
        '------------------------------------------------
        FNum1.Visible = Users_CheckL(16) : FNum2.Visible = Users_CheckL(16)
        NumIn1.Visible = Users_CheckL(16) : NumIn2.Visible = Users_CheckL(16)
        NumOut1.Visible = Users_CheckL(16) : NumOut2.Visible = Users_CheckL(16)
        NumNow1.Visible = Users_CheckL(16) : NumNow2.Visible = Users_CheckL(16)
        '---------------------------
        Rased1.Visible = Users_CheckL(17)
        Rased2.Visible = Users_CheckL(18)
        '-----------------------------
        SP.Visible = Users_CheckL(19)
        ' Delete is only ever disabled here, when FileName is empty; this routine never sets it
        ' back to True.
        If FileName = "" Then Cmd_Del.Enabled = False
        DG3.Visible = Users_CheckL(16) : DG1.Visible = Users_CheckL(16)
        '----------------------------------------------
        GroupBox3.Visible = Users_CheckL(16)
    End Sub
    '------------------------------------------------------------
    Private Sub SumNumbers()
        On Error Resume Next
        ' Totals are computed only when Gather is checked; otherwise Pur06 and Pur16 keep whatever
        ' they already hold.
        If Gather.Checked = False Then Exit Sub
        ' Both fields are zeroed first because the loop adds onto their current text; with no rows
        ' they stay 0.
        Pur06.Text = 0
        Pur16.Text = 0
        ' A zero, blank or non-numeric NumType becomes 1, so the division below never divides by
        ' zero.
        If Val(NumType.Text) = 0 Then NumType.Text = 1
        If DG2.RowCount > 0 Then
            For X As Integer = 0 To DG2.RowCount - 1
                If DefType1.Checked Then
                    ' Val turns a blank or non-numeric cell into 0, so such rows add nothing to
                    ' the total.
                    Pur06.Text = Val(Pur06.Text) + Val(DG2.Item(8, X).Value)
                Else
                    Pur16.Text = Val(Pur16.Text) + Val(DG2.Item(8, X).Value)
                End If
                ' Row headers are rewritten from 1 on each pass, so they always match row
                ' positions.
                DG2.Rows(X).HeaderCell.Value = (X + 1).ToString
            Next
            ' Example with rows 10 and 20 and NumType 4: with DefType1 checked, Pur06 = 30 and
            ' Pur16 = 30 / 4 = 7.5, rounded to Users_Digits places; unchecked, Pur16 = 30 and
            ' Pur06 = 30 × 4 = 120.
            If DefType1.Checked Then
                Pur16.Text = Math.Round(Val(Pur06.Text) / Val(NumType.Text), Users_Digits)
            Else
                Pur06.Text = Math.Round(Val(Pur16.Text) * Val(NumType.Text), Users_Digits)
            End If
        End If
    End Sub
    '----------------------------------------------------
    Private Sub Is_Older()
        ' Sets Ok for the item code, Oky1 for Serial1 and Oky2 for Serial2. Each is True when no
        ' other item uses that value. All three start True, so an unknown DatabaseType, a blank
        ' serial or a skipped check leaves its flag True; a query that throws under Resume Next
        ' sets all three False at the end.
        On Error Resume Next

        ' The flags are form-level, so resetting them here keeps a previous call's result from
        ' leaking into this one.
        Ok = True : Oky1 = True : Oky2 = True
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.Parameters.Clear()
            GSQLCmd.CommandText = "Select [Number] From [Stock_A] Where [Code] = @Code"
            GSQLCmd.Parameters.AddWithValue("@Code", SCode.Text)
            GDR = GSQLCmd.ExecuteReader
            ' Only the first returned row is compared. No row, or a row whose Number equals
            ' NumRec, leaves the code free; any other Number marks it taken.
            GDR.Read()
            If Not GDR.HasRows Then Ok = True : GoTo 1
            If GDR("Number") = NumRec Then Ok = True : GoTo 1
            If GDR("Number") <> NumRec Then Ok = False : GoTo 1
1:          GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.Parameters.Clear()
            ' Access binds the ? markers by position, so parameter names are ignored and only the
            ' order of values matters.
            AccessCmd.CommandText = "Select [Number] From [Stock_A] Where [Code] = ?"
            AccessCmd.Parameters.AddWithValue("@Code", SCode.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then Ok = True : GoTo 2
            If AccessDR("Number") = NumRec Then Ok = True : GoTo 2
            If AccessDR("Number") <> NumRec Then Ok = False : GoTo 2
2:          AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.Parameters.Clear()
            MySQLCmd.CommandText = "Select Number From Stock_A Where Code = @Code"
            MySQLCmd.Parameters.AddWithValue("@Code", SCode.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then Ok = True : GoTo 3
            If MyDR("Number") = NumRec Then Ok = True : GoTo 3
            If MyDR("Number") <> NumRec Then Ok = False : GoTo 3
3:          MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If
        '-------------------------------------------------
        If (Ok = True) And (Serial1.Text <> "") Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.Parameters.Clear()
                GSQLCmd.CommandText = "Select [Number] From [Stock_A] Where [Serial1] = @Serial OR [Serial2] = @Serial"
                GSQLCmd.Parameters.AddWithValue("@Serial", Serial1.Text)
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If Not GDR.HasRows Then Oky1 = True : GoTo 4
                If GDR("Number") = NumRec Then Oky1 = True : GoTo 4
                If GDR("Number") <> NumRec Then Oky1 = False : GoTo 4
4:              GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.Parameters.Clear()
                AccessCmd.CommandText = "Select [Number] From [Stock_A] Where [Serial1] = ? OR [Serial2] = ?"
                AccessCmd.Parameters.AddWithValue("@Serial1", Serial1.Text)
                ' The same text is added twice because each positional marker needs its own
                ' parameter.
                AccessCmd.Parameters.AddWithValue("@Serial2", Serial1.Text)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If Not AccessDR.HasRows Then Oky1 = True : GoTo 5
                If AccessDR("Number") = NumRec Then Oky1 = True : GoTo 5
                If AccessDR("Number") <> NumRec Then Oky1 = False : GoTo 5
5:              AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.Parameters.Clear()
                MySQLCmd.CommandText = "Select Number From Stock_A Where Serial1 = @Serial OR Serial2 = @Serial"
                MySQLCmd.Parameters.AddWithValue("@Serial", Serial1.Text)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If Not MyDR.HasRows Then Oky1 = True : GoTo 6
                If MyDR("Number") = NumRec Then Oky1 = True : GoTo 6
                If MyDR("Number") <> NumRec Then Oky1 = False : GoTo 6
6:              MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
        End If
        ' Serial2 is checked only when both earlier checks passed, so a taken code leaves Oky1 and
        ' Oky2 at their reset value of True.
        If (Ok = True) And (Oky1 = True) And (Serial2.Text <> "") Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.Parameters.Clear()
                GSQLCmd.CommandText = "Select [Number] From [Stock_A] Where [Serial1] = @Serial OR [Serial2] = @Serial"
                GSQLCmd.Parameters.AddWithValue("@Serial", Serial2.Text)
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If Not GDR.HasRows Then Oky2 = True : GoTo 7
                If GDR("Number") = NumRec Then Oky2 = True : GoTo 7
                If GDR("Number") <> NumRec Then Oky2 = False : GoTo 7
7:              GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.Parameters.Clear()
                AccessCmd.CommandText = "Select [Number] From [Stock_A] Where [Serial1] = ? OR [Serial2] = ?"
                AccessCmd.Parameters.AddWithValue("@Serial1", Serial2.Text)
                AccessCmd.Parameters.AddWithValue("@Serial2", Serial2.Text)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If Not AccessDR.HasRows Then Oky2 = True : GoTo 8
                If AccessDR("Number") = NumRec Then Oky2 = True : GoTo 8
                If AccessDR("Number") <> NumRec Then Oky2 = False : GoTo 8
8:              AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.Parameters.Clear()
                MySQLCmd.CommandText = "Select Number From Stock_A Where Serial1 = @Serial OR Serial2 = @Serial"
                MySQLCmd.Parameters.AddWithValue("@Serial", Serial2.Text)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If Not MyDR.HasRows Then Oky2 = True : GoTo 9
                If MyDR("Number") = NumRec Then Oky2 = True : GoTo 9
                If MyDR("Number") <> NumRec Then Oky2 = False : GoTo 9
9:              MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
        End If
        If Err.Number <> 0 Then Ok = False : Oky1 = False : Oky2 = False
    End Sub

End Class
