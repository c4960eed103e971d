' Wires the form's controls together. Load reads lists and opens record T_NumRec through
' Fill_Card, and code and name boxes look each other up in ACC_A. Amount fields recompute totals
' through SumNumbers once the shared dano flag is True. Function keys press buttons or search the
' grid, and F4 opens the FrmALA2 picker, whose chosen code is written back into a code box. The
' grid editors Text1, ACombo1 and TDate commit their value and move to the next cell on Enter.
Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdExit.Click
        Dim Mg As Integer
        ' The prompt appears only while CmdSave is enabled and Users_Check(3) is True; otherwise
        ' the form closes at once.
        If CmdSave.Enabled And Users_Check(3) Then
            ' OkCancel Or AbortRetryIgnore is 1 Or 2 = 3, the Yes/No/Cancel set. Cancel keeps the
            ' form open and No closes without saving. Yes closes only if Ok, preset to True below,
            ' is still True after S_Save.
            Mg = MsgBox(LMessage(17), MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore Or MsgBoxStyle.Question, STitle)
            If Mg = vbCancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If Mg = vbYes Then Call S_Save(False)
            Me.Cursor = Cursors.Default
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmSNA12_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        ' F10, F9 and F12 focus a button and send Enter, which presses the focused button.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' F11 finds the next cell whose shown text contains SFind. It starts one column right
            ' of the current cell and goes on from column 0 on later rows, skipping hidden
            ' columns, and it does not wrap. From row 2, column 3 it checks row 2 from column 4,
            ' then row 3 from column 0.
            Dim icol As Integer = DG.CurrentCell.ColumnIndex + 1
            Dim irow As Integer = DG.CurrentRow.Index
            For r As Integer = irow To DG.RowCount - 1
                For j As Integer = icol To DG.ColumnCount - 1
                    If DG.Columns(j).Visible = False Then Continue For
                    ' InStr gives the 1-based match position or 0, and any nonzero position
                    ' converts to True.
                    Ok = InStr(DG.Rows(r).Cells(j).FormattedValue, SFind)
                    If Ok Then
                        DG.CurrentCell = DG.Rows(r).Cells(j)
                        DG.Focus()
                        Exit Sub
                    End If
                Next j
                icol = 0
            Next r
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    Private Sub FrmSNA12_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' dano is False so handlers fired while the controls are filled skip their recalculation;
        ' Fill_Card sets it True at its end.
        dano = False
        Call Auto_Size()
        SFind = ""
        NumRec = T_NumRec
        Call Read_Money(SMoney, LRMoney, LSolM)
        Call Add_TPay(TPay)
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")
        Call Read_TSale(TSale)
        Call Fill_Card(True)
        Call FillDataSetAndView()
        Call ShowPosition()
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Audit.CheckedChanged
        ' Toggling Audit reruns SumNumbers, whose first pass recomputes MVAT and SolNet.
        If Not dano Then Exit Sub
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        ' When the code matches an ACC_A row with Mos = 1, that account replaces SName, Discount,
        ' TSale and TPay, and a nonempty KindR replaces SalesMan. DG2 is then rebuilt with CH
        ' True, and the code is copied to CCode, whose handler fills the customer. Single quotes
        ' are doubled so they stay inside the SQL literal.
        If SCode.Text <> "" Then
            Dim ds As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ds)
            If ds.Tables("ACC_A").Rows.Count > 0 Then
                CodeR = ds.Tables("ACC_A").Rows(0).Item("CodeR").ToString
                NumCode = ds.Tables("ACC_A").Rows(0).Item("Number").ToString
                ' Setting SName runs SName_TextChanged, which does nothing while SCode is filled,
                ' so the two handlers do not loop.
                SName.Text = ds.Tables("ACC_A").Rows(0).Item("Name").ToString
                Discount.Text = ds.Tables("ACC_A").Rows(0).Item("Discount").ToString
                TSale.Text = ds.Tables("ACC_A").Rows(0).Item("TSale").ToString
                TPay.Text = ds.Tables("ACC_A").Rows(0).Item("TPay").ToString
                If ds.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then SalesMan.Text = ds.Tables("ACC_A").Rows(0).Item("KindR").ToString
                Call Ins_To_Flex2(True)
                CCode.Text = SCode.Text
            Else
                ' An unmatched code clears the name and account ids but leaves DG2 and the
                ' customer unchanged.
                SName.Text = ""
                NumCode = 0
                CodeR = ""
            End If
            ds.Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CodeR = ""
        End If
    End Sub

    Private Sub SName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SName.TextChanged
        On Error Resume Next
        ' The name lookup runs only while the code is empty. The first ACC_A row with that name
        ' wins, and setting SCode then runs the full code lookup.
        If SName.Text <> "" And SCode.Text = "" Then
            Dim ds As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ds)
            If ds.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = ds.Tables("ACC_A").Rows(0).Item("Number").ToString
                SCode.Text = ds.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NumCode = 0
            End If
            ds.Clear()
        End If
    End Sub

    Private Sub CCode_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        If CCode.Text = "" Then
            Customer.Text = ""
            NCustomer = 0
        Else
            Dim ds As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ds)
            If ds.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = ds.Tables("ACC_A").Rows(0).Item("Number").ToString
                Customer.Text = ds.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                Customer.Text = ""
                NCustomer = 0
            End If
            ds.Clear()
        End If
    End Sub

    Private Sub Customer_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Customer.TextChanged
        On Error Resume Next
        ' As with SName, a name is looked up only while the code is empty, and setting CCode
        ' reruns CCode_TextChanged for the account found.
        If Customer.Text <> "" And CCode.Text = "" Then
            Dim ds As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(Customer.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ds)
            If ds.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = ds.Tables("ACC_A").Rows(0).Item("Number").ToString
                CCode.Text = ds.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NCustomer = 0
            End If
            ds.Clear()
        End If
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles TPay.SelectedIndexChanged
        If Not dano Then Exit Sub
        ' The cash choice, or a numeric TPay that Ins_To_Flex2 uses as the payment account code,
        ' sets SolD to SolNet.
        If TPay.Text = "نقدي" Or Val(TPay.Text) <> 0 Then SolD.Text = SolNet.Text
        ' The four term choices set PayTime to 28, 45, 60 or 90; any other choice leaves PayTime
        ' unchanged.
        If TPay.Text = "الفاتورة 28 يوم" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "الفاتورة 45 يوم" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "الفاتورة 60 يوم" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "الفاتورة 90 يوم" Then
            PayTime.Text = 90
        End If
        Call SumNumbers(1, True)
        Call SumNumbers(2, False)
    End Sub

    Private Sub Money_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SMoney.SelectedIndexChanged
        ' MSolM keeps the SolM value from before the switch. LRMoney and LSolM then follow
        ' SMoney's index so the three lists stay aligned. Setting SolM runs SolM_TextChanged.
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub Discount_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Discount.TextChanged
        If Not dano Then Exit Sub
        ' SolH is Total times the Discount percent, rounded to Users_Digits: Total 250 and
        ' Discount 4 give 10. The new SolH text runs SolH_TextChanged, which recomputes SolNet.
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If Not dano Then Exit Sub
        If Audit.Checked = False Then
            ' With Total 100, MVAT 15, SolH 10 and SolOther 5, SolNet is 95 with Audit off and 110
            ' with Audit on.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        End If
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub SolD_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SolD.TextChanged
        If Not dano Then Exit Sub
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SolM.TextChanged
        If Not dano Then Exit Sub
        Call SumNumbers(2, False)
    End Sub

    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SDate.KeyDown, TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, SMoney.KeyDown, NumOrder.KeyDown, TPay.KeyDown, Discount.KeyDown, SolH.KeyDown, SolOther.KeyDown, SolD.KeyDown, SalesMan.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            ' The prompt defaults to and stores into SFind, so a later F11 search looks for this
            ' text; an empty answer or Cancel stops here.
            SFind = InputBox("... أدخل رقم الفاتورة", STitle, SFind)
            If SFind = "" Then Exit Sub
            If DatabaseType = DBType.SqlServer Then
                ' The search is limited to invoices with the loaded NoInv. A hit becomes NumRec
                ' and reloads the form through Fill_Card(True); a miss leaves the form unchanged.
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInv] = '" & NoInv & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If GDR.HasRows = True Then
                    NumRec = GDR("Number")
                    ' The reader is closed before Fill_Card runs its own queries.
                    GDR.Close()
                    Call Fill_Card(True)
                Else
                    GDR.Close()
                End If
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInv] = '" & NoInv & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    NumRec = AccessDR("Number")
                    AccessDR.Close()
                    Call Fill_Card(True)
                Else
                    AccessDR.Close()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = '" & Replace(SFind, "'", "''") & "' And NoInv = '" & NoInv & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    NumRec = MyDR("Number")
                    MyDR.Close()
                    Call Fill_Card(True)
                Else
                    MyDR.Close()
                End If
            End If
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim F As New FrmALA2
            ' tCode and tName hand the current code and name to the picker through shared
            ' variables.
            tCode = SCode.Text : tName = SName.Text
            i = F.ShowDialog(Me)
            ' Column 1 of the picker's current row holds the code.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = F.DG(1, F.DG.CurrentRow.Index).Value
            F.Dispose()
        End If
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' On Enter with a matched account whose CodeR is empty and which is also the customer, the
        ' picker opens with Tag "CodeR" to choose CCode. Focus then moves on.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            If NCustomer = NumCode And CodeR = "" And Users_EmpChk(11) Then
                Dim F As New FrmALA2
                tCode = SCode.Text : F.Tag = "CodeR"
                i = F.ShowDialog(Me)
                If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = F.DG(1, F.DG.CurrentRow.Index).Value
            End If
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_EmpChk(11) Then
            Dim F As New FrmALA2
            tCode = SCode.Text : tName = SName.Text
            i = F.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = F.DG(1, F.DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim F As New FrmALA2
            tCode = CCode.Text : tName = Customer.Text
            i = F.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = F.DG(1, F.DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub Customer_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim F As New FrmALA2
            tCode = CCode.Text : tName = Customer.Text
            i = F.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = F.DG(1, F.DG.CurrentRow.Index).Value
        End If
    End Sub

    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            ' Besides moving focus, Enter fills the first DG line's columns 0 and 1 with
            ' Users_Stock and Users_Group when they are empty.
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' The editor's value is written to the cell at LastCol, LastRow. A CCell result of
                ' -1 is handled as the end of the row: the grid moves to the next row at CCell(DG,
                ' -1). It copies columns 0 and 1 from the row just left into empty cells, column 1
                ' only when Users_Group is set.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape hides the editor without writing its value back.
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                ' Up and Down commit the value first, then send the arrow key to the grid.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter and Escape work as in Text1_KeyDown, for the combo editor.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
        End Select
    End Sub

    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter and Escape work as in Text1_KeyDown, for the date editor.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows.Item(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                TDate.Visible = False
                DG.Focus()
        End Select
    End Sub

End Class
