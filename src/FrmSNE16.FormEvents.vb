' Handles the form's events: loading, closing with an optional save, function-key shortcuts,
' account lookup by code or name, payment and currency choices, discount arithmetic, and
' Enter-driven movement through the fields and DG's cells. FrmSNE16_Load sets NumRec and NoInv and
' fills the currency and price lists before Fill_Card, whose values depend on them. Several
' handlers return early while dano is False, so values written during loading do not trigger
' recalculation. SCode and SName changes feed each other: a found name fills the code, and the
' code lookup fills the remaining account fields.
Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim C As Boolean, iSave As Integer
        ' The first = assigns and the rest compare, so C is True only when saving is enabled and
        ' permission 3 is granted.
        C = CmdSave.Enabled = True And Users_Check(3) = True
        If C = True Then
            ' vbOKCancel plus vbAbortRetryIgnore is 1 + 2 = 3, the Yes/No/Cancel button set, so
            ' the answer is Yes, No or Cancel.
            iSave = MsgBox(LMessage(17), _
            vbOKCancel + vbAbortRetryIgnore + vbQuestion, STitle)
            If iSave = vbCancel Then
                Exit Sub
            Else
                ' Ok starts True, so No closes without saving. After Yes, the form closes only if
                ' Ok is still True once S_Save returns.
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If iSave = vbYes Then Call S_Save(False)
                Me.Cursor = Cursors.Default
                If Ok = True Then Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmSNE16_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim e0 As Integer, e1 As Integer, e2 As Integer, e21 As Integer
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            e1 = Me.DG.CurrentCell.ColumnIndex + 1
            e0 = Me.DG.CurrentRow.Index
            For e2 = e0 To DG.RowCount - 1
                For e21 = e1 To DG.ColumnCount - 1
                    If DG.Columns(e21).Visible = False Then GoTo 100
                    Ok = (InStr(DG.Rows(e2).Cells(e21).FormattedValue, SFind) <> 0)
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(e2).Cells(e21)
                        DG.Rows(e2).Cells(e21).Selected = True
                        Me.DG.Focus()
                        Exit Sub
                    End If
100:            Next
                e1 = 0
            Next
            Exit Sub
            '  Exit
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmSNE16_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        Call Auto_Size()
        SFind = ""
        ' NumRec and NoInv must be set before Fill_Card, which reads the record by NumRec and
        ' builds the window title from NoInv.
        NumRec = T_NumRec
        ' The currency lists are filled first because Fill_Card selects entries in LRMoney and
        ' LSolM by their text.
        Call Read_Money(SMoney, LRMoney, LSolM)
        Call Add_TPay(TPay)
        NoInv = tNoInv
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Read_TSale(TSale)
        Call Fill_Card(True)
        Call FillDataSetAndView()
        ShowPosition()
    End Sub
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        ' dano is False while Fill_Card writes the form, so setting Audit during loading does not
        ' recalculate.
        If dano = False Then Exit Sub
        Call SumNumbers()
    End Sub
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        Dim DS1 As New DataSet
        ' Only accounts with Mos = 2 match, and quotes are doubled for the SQL literal. An unknown
        ' or empty code clears the name and sets NumCode to 0. Writing SName here fires
        ' SName_TextChanged, which does nothing because SCode is not empty.
        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "'" & " And [Mos] = 2", "ACC_A", DS1)
            If DS1.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = (DS1.Tables("ACC_A").Rows(0)("Number").ToString)
                SName.Text = DS1.Tables("ACC_A").Rows(0)("Name").ToString
                Discount.Text = DS1.Tables("ACC_A").Rows(0)("Discount").ToString
                TSale.Text = DS1.Tables("ACC_A").Rows(0)("TSale").ToString
                Customer.Text = DS1.Tables("ACC_A").Rows(0)("Addr6").ToString
            Else
                SName.Text = ""
                NumCode = 0
            End If
            DS1.Clear()
        Else
            SName.Text = ""
            NumCode = 0
        End If
    End Sub
    Private Sub SName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        Dim DS1 As New DataSet
        ' Runs only while no code is typed. A found name writes SCode, whose change handler then
        ' fills the discount, price list and customer.
        If SName.Text <> "" And SCode.Text = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "'" & " And [Mos] = 2", "ACC_A", DS1)
            If DS1.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = (DS1.Tables("ACC_A").Rows(0)("Number").ToString)
                SCode.Text = DS1.Tables("ACC_A").Rows(0)("Code").ToString
            Else
                NumCode = 0
            End If
            DS1.Clear()
        End If
    End Sub
    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        ' Only the four bill options set PayTime; any other choice leaves the days as they were.
        If TPay.Text = "Bill 28 Days" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "Bill 45 Days" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "Bill 60 Days" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "Bill 90 Days" Then
            PayTime.Text = 90
        End If
        Call SumNumbers()
    End Sub
    Private Sub Money_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' MSolM keeps the SolM value shown before the change. LRMoney and LSolM are parallel lists
        ' indexed like SMoney, so the same index picks the new currency's values. This handler
        ' does not check dano.
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub
    Private Sub Discount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        ' SolH is Total times Discount percent, rounded to Users_Digits places; for example, Total
        ' 250 and Discount 4 give 10. Writing SolH then fires SolH_TextChanged.
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged
        If dano = False Then Exit Sub
        ' Net is Total minus SolH, with MVAT added when Audit is checked; for example, Total 250,
        ' SolH 10 and MVAT 35 give 275.
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text), Users_Digits)
        End If
        Call SumNumbers()
    End Sub
    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, SMoney.KeyDown, Pay.KeyDown, Discount.KeyDown, Customer.KeyDown, SolH.KeyDown, SalesMan.KeyDown, TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, TPay.KeyDown
        ' For every control listed in Handles, Enter moves focus to the next control in tab order.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            ' F4 asks for an order number, which is also kept in SFind for the F11 search. Cancel
            ' or an empty answer stops here.
            SFind = InputBox("Enter order no. ...", STitle, SFind)
            If SFind = "" Then Exit Sub
            If DatabaseType = DBType.SqlServer Then
                ' Looks only among records of the same NoInv kind. The first match becomes NumRec
                ' and the form reloads it; no match leaves the form unchanged.
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInvE] = '" & Replace(NoInv, "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                If GDR.HasRows Then
                    NumRec = (GDR("Number"))
                    GDR.Close()
                    Fill_Card(True)
                Else
                    GDR.Close()
                End If
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInvE] = '" & Replace(NoInv, "'", "''") & "'"
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                If AccessDR.HasRows Then
                    NumRec = (AccessDR("Number"))
                    AccessDR.Close()
                    Fill_Card(True)
                Else
                    AccessDR.Close()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                ' MySQL treats backslash as an escape in string literals by default, so
                ' backslashes are doubled before quotes are.
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = '" & Replace(Replace(SFind, "\", "\\"), "'", "''") & "' And NoInvE = '" & Replace(Replace(NoInv, "\", "\\"), "'", "''") & "'"
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                If MyDR.HasRows Then
                    NumRec = (MyDR("Number"))
                    MyDR.Close()
                    Fill_Card(True)
                Else
                    MyDR.Close()
                End If
            End If
        End If
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim F As New FrmALE1
            tCode = SCode.Text : tName = SName.Text
            i = F.ShowDialog(Me)
            ' OK or Yes copies column 1 of the chosen row into SCode, which fires the account
            ' lookup.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = F.DG(1, F.DG.CurrentRow.Index).Value
            F.Dispose()
        End If
    End Sub
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Enter And NumCode = 0) And Users_CheckL(1) = True Then
            Dim F As New FrmALE1
            tCode = SCode.Text : tName = SName.Text
            i = F.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = F.DG(1, F.DG.CurrentRow.Index).Value
            F.Dispose()
        End If
    End Sub
    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            ' Enter also fills the first row's first two cells with the user's default stock and
            ' group when they are empty.
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If
    End Sub
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            ' Enter commits the editor's text to the cell at LastCol, LastRow, then asks CCell for
            ' the next column. A result of -1 ends the row: the cursor moves to the next row at
            ' column CCell(DG, -1) and copies the previous row's first two cells into blank ones,
            ' the second only when Users_Group is not empty.
            Case 13 ' Enter
                Call PSetCellValue(LastCol, LastRow) : DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case 27  ' Esc
                ' Esc hides the editor without calling PSetCellValue, so the typed text is
                ' dropped.
                bDoNotEdit = False
                Me.Text1.Visible = False : DG.Focus()
            Case 38 ' Up Arrow
                ' Up and Down commit the edit first, then pass the arrow key on to DG.
                Call PSetCellValue(LastCol, LastRow)
                Me.DG.Focus() : SendKeys.Send("{Up}")
            Case 40 ' Down Arrow
                Call PSetCellValue(LastCol, LastRow)
                Me.DG.Focus() : SendKeys.Send("{Down}")
        End Select
    End Sub
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            ' Same Enter handling as Text1_KeyDown, applied to the combo editor.
            Case 13 ' Enter
                Call PSetCellValue(LastCol, LastRow) : DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case 27  ' Esc
                ' Esc hides the combo without committing its value.
                bDoNotEdit = False
                Me.ACombo1.Visible = False : DG.Focus()
        End Select
    End Sub
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            ' Same Enter handling as Text1_KeyDown, applied to the date editor.
            Case 13 ' Enter
                Call PSetCellValue(LastCol, LastRow) : DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case 27  ' Esc
                bDoNotEdit = False
                Me.TDate.Visible = False : DG.Focus()
        End Select
    End Sub
End Class
