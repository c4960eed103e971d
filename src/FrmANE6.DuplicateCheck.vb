' Sets which buttons and fields the form shows from Users_CheckL and New_Edit results, totals a
' grid column into paired purchase fields, and checks whether the entered code or serials already
' belong to another Stock_A record. Majed and SumNumbers only touch controls, while Is_Older runs
' parameterised queries through whichever shared command and reader pair matches DatabaseType.
' Is_Older leaves its outcome in the shared Ok, Oky1 and Oky2 flags, and it compares hits against
' NumRec, so NumRec must identify the record being edited before the check runs.
Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form

    Private Sub Majed()
        ' Save depends on New_Edit(3) and New depends only on permission 13, so both are set
        ' whether or not a record is loaded.
        CmdSave.Enabled = New_Edit(3)
        CmdNew.Enabled = Users_CheckL(13)
        ' A NumRec above zero means a record is loaded, so the record-dependent buttons get their
        ' permission values; otherwise they are all disabled regardless of permissions.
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
        ' Permission 18 controls the whole sale price group, including Rased2 further down.
        Sale01.Visible = Users_CheckL(18)
        Sale02.Visible = Users_CheckL(18)
        Sale03.Visible = Users_CheckL(18)
        Sale04.Visible = Users_CheckL(18)
        Sale05.Visible = Users_CheckL(18)
        Sale06.Visible = Users_CheckL(18)
        Sale11.Visible = Users_CheckL(18)
        Sale12.Visible = Users_CheckL(18)
        Sale13.Visible = Users_CheckL(18)
        Sale14.Visible = Users_CheckL(18)
        Sale15.Visible = Users_CheckL(18)
        Sale16.Visible = Users_CheckL(18)
        LSale1.Visible = Users_CheckL(18)
        OSale1.Visible = Users_CheckL(18)
        WSale1.Visible = Users_CheckL(18)
        ASale1.Visible = Users_CheckL(18)
        LSale2.Visible = Users_CheckL(18)
        OSale2.Visible = Users_CheckL(18)
        WSale2.Visible = Users_CheckL(18)
        ASale2.Visible = Users_CheckL(18)

        ' Permission 17 controls the purchase group and Rased1, while SolRet shares permission 0
        ' with CmdPrice.
        Pur01.Visible = Users_CheckL(17)
        Pur02.Visible = Users_CheckL(17)
        Pur03.Visible = Users_CheckL(17)
        Pur04.Visible = Users_CheckL(17)
        Pur05.Visible = Users_CheckL(17)
        Pur06.Visible = Users_CheckL(17)
        Pur11.Visible = Users_CheckL(17)
        Pur12.Visible = Users_CheckL(17)
        Pur13.Visible = Users_CheckL(17)
        Pur14.Visible = Users_CheckL(17)
        Pur15.Visible = Users_CheckL(17)
        Pur16.Visible = Users_CheckL(17)
        PurF11.Visible = Users_CheckL(17)
        PurF12.Visible = Users_CheckL(17)
        PurF21.Visible = Users_CheckL(17)
        PurF22.Visible = Users_CheckL(17)
        SolRet.Visible = Users_CheckL(0)

        ' Permission 16 controls the quantity fields, and below it also controls the grids DG1 and
        ' DG3 and GroupBox3.
        FNum1.Visible = Users_CheckL(16)
        FNum2.Visible = Users_CheckL(16)
        NumIn1.Visible = Users_CheckL(16)
        NumIn2.Visible = Users_CheckL(16)
        NumOut1.Visible = Users_CheckL(16)
        NumOut2.Visible = Users_CheckL(16)
        NumNow1.Visible = Users_CheckL(16)
        NumNow2.Visible = Users_CheckL(16)
        Rased1.Visible = Users_CheckL(17)
        Rased2.Visible = Users_CheckL(18)

        SP.Visible = Users_CheckL(19)

        ' Cmd_Del is only ever disabled here and never re-enabled, so its enabled state otherwise
        ' comes from elsewhere.
        If FileName = "" Then Cmd_Del.Enabled = False

        DG3.Visible = Users_CheckL(16)
        DG1.Visible = Users_CheckL(16)
        GroupBox3.Visible = Users_CheckL(16)

    End Sub
    Private Sub SumNumbers()
        ' Errors, for example from reading a grid cell, are skipped and the loop continues, so a
        ' bad row can leave a partial total.
        On Error Resume Next

        ' Nothing changes unless Gather is checked, and both totals restart from zero so repeated
        ' calls do not accumulate.
        If Gather.Checked Then
            Pur06.Text = 0 : Pur16.Text = 0
            ' Forcing a zero or non-numeric NumType to 1 keeps the division below from dividing by
            ' zero.
            If Val(NumType.Text) = 0 Then NumType.Text = 1

            If DG2.RowCount > 0 Then
                For I As Integer = 0 To DG2.RowCount - 1

                    ' DefType1 decides which of the two fields column 8 is summed into; the other
                    ' field is then derived from it.
                    If DefType1.Checked Then
                        Pur06.Text = Val(Pur06.Text) + Val(DG2.Item(8, I).Value)
                    Else
                        Pur16.Text = Val(Pur16.Text) + Val(DG2.Item(8, I).Value)
                    End If

                    ' Rows are renumbered from 1 in their header cells on every pass, so the
                    ' numbers stay correct after rows are added or removed.
                    DG2.Rows(I).HeaderCell.Value = (I + 1).ToString
                Next
                ' Example: column 8 values 10 and 20 with NumType 12 and DefType1 checked give
                ' Pur06 = 30 and Pur16 = 30 / 12 = 2.5, rounded to Users_Digits. When DefType1 is
                ' unchecked, Pur16 = 30 and Pur06 = 30 * 12 = 360.
                If DefType1.Checked Then
                    Pur16.Text = Math.Round(Val(Pur06.Text) / Val(NumType.Text), Users_Digits)
                Else
                    Pur06.Text = Math.Round(Val(Pur16.Text) * Val(NumType.Text), Users_Digits)
                End If
            End If
        End If
    End Sub

    Private Sub Is_Older()
        ' Any error is skipped so the readers still close, and all three flags are set False at the
        ' end if any query failed.
        On Error Resume Next
        ' All flags start True so a check that is skipped counts as passed.
        Ok = True : Oky1 = True : Oky2 = True

        If DatabaseType = DBType.SqlServer Then
            ' A duplicate code is allowed only when the matching row is the current record,
            ' NumRec; no match also passes.
            GSQLCmd.CommandText = "Select [Number] From [Stock_A] Where [Code] = @Code"
            GSQLCmd.Parameters.Clear()
            GSQLCmd.Parameters.AddWithValue("@Code", SCode.Text)
            ' Only the first returned row is read and compared with NumRec.
            GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If Not GDR.HasRows Then
                Ok = True
            Else
                ' If reading Number throws, Ok keeps its True value until the error test at the
                ' end.
                If GDR("Number") = NumRec Then
                    Ok = True
                ElseIf GDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            ' The reader is closed before the command is reused, because each provider's shared
            ' command needs its previous reader closed before it can execute again.
            GDR.Close()
            GSQLCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.Access Then
            ' Access parameters are positional, so the single ? gets the one value added; the name
            ' given to AddWithValue is not used for matching.
            AccessCmd.CommandText = "Select [Number] From [Stock_A] Where [Code] = ?"
            AccessCmd.Parameters.Clear()
            AccessCmd.Parameters.AddWithValue("@Code", SCode.Text)
            AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If Not AccessDR.HasRows Then
                Ok = True
            Else
                If AccessDR("Number") = NumRec Then
                    Ok = True
                ElseIf AccessDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            AccessDR.Close()
            AccessCmd.Parameters.Clear()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "Select Number From Stock_A Where Code = @Code"
            MySQLCmd.Parameters.Clear()
            MySQLCmd.Parameters.AddWithValue("@Code", SCode.Text)
            MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If Not MyDR.HasRows Then
                Ok = True
            Else
                If MyDR("Number") = NumRec Then
                    Ok = True
                ElseIf MyDR("Number") <> NumRec Then
                    Ok = False
                End If
            End If
            MyDR.Close()
            MySQLCmd.Parameters.Clear()
        End If

        ' The first serial is checked only when the code passed and the serial is filled in. It is
        ' matched against both serial columns, so the same serial cannot sit in either slot of
        ' another record.
        If Ok And Serial1.Text <> "" Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_A] Where [Serial1] = @Serial OR [Serial2] = @Serial"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Serial", Serial1.Text)
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If Not GDR.HasRows Then
                    Oky1 = True
                Else
                    If GDR("Number") = NumRec Then
                        Oky1 = True
                    ElseIf GDR("Number") <> NumRec Then
                        Oky1 = False
                    End If
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                ' Access binds one value per ?, so the same serial text is added twice to fill
                ' both placeholders.
                AccessCmd.CommandText = "Select [Number] From [Stock_A] Where [Serial1] = ? OR [Serial2] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Serial1", Serial1.Text)
                AccessCmd.Parameters.AddWithValue("@Serial2", Serial1.Text)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If Not AccessDR.HasRows Then
                    Oky1 = True
                Else
                    If AccessDR("Number") = NumRec Then
                        Oky1 = True
                    ElseIf AccessDR("Number") <> NumRec Then
                        Oky1 = False
                    End If
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_A Where Serial1 = @Serial OR Serial2 = @Serial"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Serial", Serial1.Text)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If Not MyDR.HasRows Then
                    Oky1 = True
                Else
                    If MyDR("Number") = NumRec Then
                        Oky1 = True
                    ElseIf MyDR("Number") <> NumRec Then
                        Oky1 = False
                    End If
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
        End If
        ' The second serial is checked only when both earlier checks passed, so at most one flag
        ' ends up False, apart from the error case below.
        If Ok And Oky1 And Serial2.Text <> "" Then
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_A] Where [Serial1] = @Serial OR [Serial2] = @Serial"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@Serial", Serial2.Text)
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If Not GDR.HasRows Then
                    Oky2 = True
                Else
                    If GDR("Number") = NumRec Then
                        Oky2 = True
                    ElseIf GDR("Number") <> NumRec Then
                        Oky2 = False
                    End If
                End If
                GDR.Close()
                GSQLCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.Access Then
                ' The same two-placeholder binding is used as for the first serial, this time with
                ' Serial2 text.
                AccessCmd.CommandText = "Select [Number] From [Stock_A] Where [Serial1] = ? OR [Serial2] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@Serial1", Serial2.Text)
                AccessCmd.Parameters.AddWithValue("@Serial2", Serial2.Text)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If Not AccessDR.HasRows Then
                    Oky2 = True
                Else
                    If AccessDR("Number") = NumRec Then
                        Oky2 = True
                    ElseIf AccessDR("Number") <> NumRec Then
                        Oky2 = False
                    End If
                End If
                AccessDR.Close()
                AccessCmd.Parameters.Clear()
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_A Where Serial1 = @Serial OR Serial2 = @Serial"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@Serial", Serial2.Text)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If Not MyDR.HasRows Then
                    Oky2 = True
                Else
                    If MyDR("Number") = NumRec Then
                        Oky2 = True
                    ElseIf MyDR("Number") <> NumRec Then
                        Oky2 = False
                    End If
                End If
                MyDR.Close()
                MySQLCmd.Parameters.Clear()
            End If
        End If

        ' Err.Number is non-zero here if a statement failed and was skipped under On Error Resume
        ' Next, and any such failure turns all three flags False.
        If Err.Number <> 0 Then Ok = False : Oky1 = False : Oky2 = False

    End Sub

End Class
