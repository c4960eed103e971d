' Handles the keyboard, lookup and recalculation events of an entry form: the header holds an
' account, a customer, payment terms, a currency and discount totals, and grid DG holds the lines.
' Load reads the lists and record NumRec. After that, typing a code or a name in either account
' pair queries ACC_A and fills the partner field, and each name handler queries only while its
' code box is empty, so the pairs never loop. Discount, payment-term and Audit changes feed
' SumNumbers, all guarded by the shared dano flag. Enter tabs onward, F4 opens pickers, and the
' cell editors Text1, ACombo1 and TDate write back through PSetCellValue.
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks before closing only when saving is possible and Users_Check(3) is set; otherwise the
    ''' form closes at once.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Answer As Integer
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            ' vbAbortRetryIgnore (2) plus vbOKCancel (1) adds up to 3, the Yes/No/Cancel button
            ' set, so the reply 2 below is Cancel and 6 is Yes.
            Answer = MsgBox(LMessage(17), MsgBoxStyle.Question + vbAbortRetryIgnore + vbOKCancel, STitle)
            If Answer = 2 Then
                Exit Sub
            Else
                ' Ok is set here and read again after S_Save, so the form closes only if Ok is
                ' still True once the save has run; choosing No skips the save and closes.
                Ok = True
                Me.Cursor = Cursors.WaitCursor
                If Answer = 6 Then S_Save(False)
                Me.Cursor = Cursors.Default
                If Ok = True Then Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmSNA5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim i As Integer, j As Integer, Rw As Integer, Cl As Integer
        ' F10, F9 and F12 focus a button and send Enter, so that button's Click handler does the
        ' work and a disabled Save or New button blocks the key.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' The scan starts one column right of the current cell, so repeated presses step past
            ' the last match: from row 3, column 5 it tries row 3 from column 6, then each later
            ' row from column 0, and it never wraps to the top.
            Cl = DG.CurrentCell.ColumnIndex + 1
            For Rw = DG.CurrentRow.Index To DG.RowCount - 1
                For Cl = Cl To DG.ColumnCount - 1
                    If DG.Columns(Cl).Visible = False Then Continue For
                    ' InStr gives the 1-based position of SFind in the displayed text or 0, so any
                    ' substring of a visible cell matches.
                    Ok = InStr(DG.Rows(Rw).Cells(Cl).FormattedValue, SFind) <> 0
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(Rw).Cells(Cl)
                        DG.Focus()
                        Exit Sub
                    End If
                Next Cl
                Cl = 0
            Next Rw
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmSNA5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' While dano is False the handlers that test it skip recalculation, so loading the lists
        ' and the record does not trigger totals.
        dano = False
        Auto_Size()
        ' Clearing SFind disables F11 until a search is entered; NumRec is the record Fill_Card
        ' loads.
        SFind = "" : NumRec = T_NumRec
        Read_Money(SMoney, LRMoney, LSolM)
        Add_TPay(TPay)
        NoInv = tNoInv
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_TSale(TSale)
        Fill_Card(True)
        FillDataSetAndView()
        ShowPosition()
    End Sub

    ''' <summary>
    ''' Switching Audit recalculates only after loading; SumNumbers then rebuilds each line tax in
    ''' the other mode.
    ''' </summary>
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        If dano = False Then Exit Sub
        SumNumbers()
    End Sub

    ''' <summary>
    ''' Resolves a typed account code against ACC_A rows with Mos = 1; On Error Resume Next skips
    ''' any failing statement and leaves those fields as they were.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Dim DsAll As New DataSet, R As DataRow
            ' Single quotes are doubled so the text can sit inside the SQL string literal; only
            ' the first matching row is used.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", DsAll)
            If DsAll.Tables.Contains("ACC_A") AndAlso DsAll.Tables("ACC_A").Rows.Count > 0 Then
                R = DsAll.Tables("ACC_A").Rows(0)
                CodeR = R.Item("CodeR").ToString
                NumCode = R.Item("Number").ToString
                SName.Text = R.Item("Name").ToString : Discount.Text = R.Item("Discount").ToString
                TSale.Text = R.Item("TSale").ToString : TPay.Text = R.Item("TPay").ToString
                ' The salesman is replaced only when the account has a KindR value, so an empty
                ' KindR keeps the current choice.
                If R.Item("KindR").ToString <> "" Then SalesMan.Text = R.Item("KindR").ToString
                ' Copying the code into CCode fires CCode_TextChanged, which loads the same
                ' account as customer.
                CCode.Text = SCode.Text
            Else
                ' An unknown or empty code resets the linked values and selects the first
                ' currency, which also runs Money_SelectedIndexChanged.
                SName.Text = "" : NumCode = 0 : CodeR = "" : SMoney.SelectedIndex = 0
            End If
            DsAll.Clear()
        Else
            SName.Text = "" : NumCode = 0 : CodeR = "" : SMoney.SelectedIndex = 0
        End If
    End Sub

    Private Sub SName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        ' The query runs only while SCode is empty, which also stops a loop when SCode_TextChanged
        ' writes SName.
        If SName.Text <> "" And SCode.Text = "" Then
            Dim DsAll As New DataSet, R As DataRow
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", DsAll)
            If DsAll.Tables("ACC_A").Rows.Count > 0 Then
                R = DsAll.Tables("ACC_A").Rows(0)
                NumCode = R.Item("Number").ToString
                ' Writing the code fires SCode_TextChanged, which fills the remaining account
                ' fields from the same ACC_A row.
                SCode.Text = R.Item("Code").ToString
            Else
                NumCode = 0
            End If
            DsAll.Clear()
        End If
    End Sub

    ''' <summary>
    ''' An empty or unknown customer code clears both the name and NCustomer.
    ''' </summary>
    Private Sub CCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        If CCode.Text <> "" Then
            Dim DsAll As New DataSet, R As DataRow
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", DsAll)
            If DsAll.Tables("ACC_A").Rows.Count > 0 Then
                R = DsAll.Tables("ACC_A").Rows(0)
                NCustomer = R.Item("Number").ToString
                Customer.Text = R.Item("Name").ToString
            Else
                Customer.Text = "" : NCustomer = 0
            End If
            DsAll.Clear()
        Else
            Customer.Text = "" : NCustomer = 0
        End If
    End Sub
    Private Sub Customer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Customer.TextChanged
        On Error Resume Next
        ' Name-to-code lookup for the customer, run only while CCode is empty; setting CCode then
        ' loads the rest through CCode_TextChanged.
        If Customer.Text <> "" And CCode.Text = "" Then
            Dim DsAll As New DataSet, R As DataRow
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(Customer.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", DsAll)
            If DsAll.Tables("ACC_A").Rows.Count > 0 Then
                R = DsAll.Tables("ACC_A").Rows(0)
                NCustomer = R.Item("Number").ToString
                CCode.Text = R.Item("Code").ToString
            Else
                NCustomer = 0
            End If
            DsAll.Clear()
        End If
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        ' Each known payment-term text puts its day count (28, 45, 60 or 90) into PayTime; any
        ' other text leaves PayTime unchanged before totals are recomputed.
        If TPay.Text = "الفاتورة 28 يوم" Then
            PayTime.Text = 28
        Else
            If TPay.Text = "الفاتورة 45 يوم" Then
                PayTime.Text = 45
            Else
                If TPay.Text = "الفاتورة 60 يوم" Then
                    PayTime.Text = 60
                Else
                    If TPay.Text = "الفاتورة 90 يوم" Then PayTime.Text = 90
                End If
            End If
        End If
        SumNumbers()
    End Sub

    Private Sub Money_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' The old rate is kept in MSolM before SolM is overwritten, so CmdCMoney can convert by
        ' the ratio of new to old rate; a second change before converting replaces it.
        MSolM = Val(SolM.Text)
        ' SMoney, LRMoney and LSolM are parallel lists filled by Read_Money, so one index selects
        ' the matching entry in all three.
        LRMoney.SelectedIndex = SMoney.SelectedIndex : LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text : RMoney.Text = LRMoney.Text
    End Sub

    Private Sub Discount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        ' The discount amount is a percentage of Total: Total 200 and Discount 5 give SolH 10, and
        ' setting SolH runs SolH_TextChanged.
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged
        If dano = False Then Exit Sub
        If Audit.Checked = False Then
            ' Net is Total less SolH, plus MVAT when Audit is checked: Total 200, SolH 10 and MVAT
            ' 28.5 give 190 unchecked or 218.5 checked.
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text), Users_Digits)
        End If
        SumNumbers()
    End Sub

    Private Sub NumOrder_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, _
    TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, SMoney.KeyDown, Pay.KeyDown, _
    Discount.KeyDown, TPay.KeyDown, SolH.KeyDown, SalesMan.KeyDown
        ' Enter in these header fields acts as Tab, moving to the next control in tab order.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub


    Private Sub NumInv_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            Dim SNo As String = InputBox("... أدخل رقم الطلب", STitle, SFind)
            ' InputBox returns an empty string on Cancel, and a string compared with Nothing is
            ' compared with an empty string, so Cancel or blank input exits.
            If SNo = Nothing Then Exit Sub
            ' Storing the number in SFind also makes it the text F11 searches for.
            SFind = SNo
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInv] = '" & Replace(NoInv, "'", "''") & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Only the first row's Number is used, and the reader is closed before
                ' Fill_Card(True) reloads the form.
                If GDR.HasRows = True Then
                    NumRec = GDR("Number")
                    GDR.Close()
                    Fill_Card(True)
                Else
                    GDR.Close()
                End If
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInv] = '" & Replace(NoInv, "'", "''") & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows = True Then
                    NumRec = AccessDR("Number")
                    AccessDR.Close()
                    Fill_Card(True)
                Else
                    AccessDR.Close()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                ' MySQL treats backslash as an escape inside string literals, so backslashes are
                ' doubled before quotes are.
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = '" & Replace(Replace(SFind, "\", "\\"), "'", "''") & "' And NoInv = '" & Replace(Replace(NoInv, "\", "\\"), "'", "''") & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows = True Then
                    NumRec = MyDR("Number")
                    MyDR.Close()
                    Fill_Card(True)
                Else
                    MyDR.Close()
                End If
            End If
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim M As New FrmALA2
            tCode = SCode.Text : tName = SName.Text
            i = M.ShowDialog(Me)
            ' On OK or Yes, column 1 of the picker's current row becomes the code, which fires the
            ' lookup in SCode_TextChanged.
            If i = System.Windows.Forms.DialogResult.OK Or i = System.Windows.Forms.DialogResult.Yes Then SCode.Text = M.DG(1, M.DG.CurrentRow.Index).Value
            M.Dispose()
        End If
    End Sub

    Private Sub SName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' Enter on a found account may first offer a second pick and then moves on; Enter on an
        ' unknown name, or F4, opens the account picker without sending Tab.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            ' The second picker opens only while the customer is the account just found and CodeR
            ' is empty; its choice goes to CCode, not SCode.
            If NCustomer = NumCode And CodeR = "" And Users_EmpChk(11) = True Then
                Dim M As New FrmALA2
                tCode = SCode.Text : M.Tag = "CodeR"
                i = M.ShowDialog(Me)
                If i = System.Windows.Forms.DialogResult.OK Or i = System.Windows.Forms.DialogResult.Yes Then CCode.Text = M.DG(1, M.DG.CurrentRow.Index).Value
                M.Dispose()
            End If
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_EmpChk(11) = True Then
            Dim M As New FrmALA2
            tCode = SCode.Text : tName = SName.Text
            i = M.ShowDialog(Me)
            If i = System.Windows.Forms.DialogResult.OK Or i = System.Windows.Forms.DialogResult.Yes Then SCode.Text = M.DG(1, M.DG.CurrentRow.Index).Value
            M.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Same picker as for SCode, but the chosen value goes to CCode and so drives the customer
    ''' lookup.
    ''' </summary>
    Private Sub CCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim M As New FrmALA2
            tCode = CCode.Text : tName = Customer.Text
            i = M.ShowDialog(Me)
            If i = System.Windows.Forms.DialogResult.OK Or i = System.Windows.Forms.DialogResult.Yes Then CCode.Text = M.DG(1, M.DG.CurrentRow.Index).Value
            M.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Works like CCode_KeyDown; the pick is written to CCode, not to Customer.
    ''' </summary>
    Private Sub Customer_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim M As New FrmALA2
            tCode = CCode.Text : tName = Customer.Text
            i = M.ShowDialog(Me)
            If i = System.Windows.Forms.DialogResult.OK Or i = System.Windows.Forms.DialogResult.Yes Then CCode.Text = M.DG(1, M.DG.CurrentRow.Index).Value
            M.Dispose()
        End If
    End Sub
    Private Sub PayTime_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            ' Seeds the first grid row with Users_Stock and Users_Group when those cells are
            ' empty; with no rows the access fails and is skipped.
            If DG.Item(0, 0).Value = Nothing Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = Nothing Then DG.Item(1, 0).Value = Users_Group
        End If
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' PSetCellValue writes the edited value into the cell at LastCol and LastRow
                ' before focus returns to DG, so moving on keeps the edit.
                Call PSetCellValue(LastCol, LastRow) : DG.Focus()
                ' CCell gives the next column to go to, and -1 is taken as no further column in
                ' this row.
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    ' At a row's end, focus moves to the next row at the column CCell gives for
                    ' -1. Empty columns 0 and 1 are copied down from the previous row, column 1
                    ' only while Users_Group is set.
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = Nothing Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = Nothing And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If

            Case Keys.Escape
                ' Escape hides the editor without calling PSetCellValue, so the cell keeps its old
                ' value.
                bDoNotEdit = False : Text1.Visible = False : DG.Focus()

            Case Keys.Up
                ' Up and Down save first, then let DG move the selection itself through SendKeys.
                Call PSetCellValue(LastCol, LastRow) : DG.Focus() : SendKeys.Send("{Up}")

            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow) : DG.Focus() : SendKeys.Send("{Down}")

        End Select
    End Sub

    ''' <summary>
    ''' Repeats Text1's Enter and Escape steps; arrow keys are not handled here, so they stay with
    ''' the control.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow) : DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = Nothing Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = Nothing And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If

            Case Keys.Escape
                bDoNotEdit = False : ACombo1.Visible = False : DG.Focus()

        End Select
    End Sub

    Private Sub TDate_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow) : DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = Nothing Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = Nothing And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False : TDate.Visible = False : DG.Focus()

        End Select
    End Sub
End Class
