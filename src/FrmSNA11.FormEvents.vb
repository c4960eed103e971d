' Handles the sales-invoice form's events: loading, keyboard shortcuts, account and customer
' lookups, payment and currency choices, and the keys that commit or cancel the floating grid
' editors. FrmSNA11_Load takes NumRec from T_NumRec, fills the lists and calls Fill_Card. After
' that, the shared dano flag gates the recalculation handlers, which chain into SumNumbers. Code
' and name boxes resolve each other through ACC_A, and setting one fires the other's handler. The
' three editor key handlers commit through PSetCellValue(LastCol, LastRow) and then move DG's
' current cell.
Imports System.Data.SQLite
Imports Analog
#If SQL = 1 Then
Imports System.Data.SqlClient
#ElseIf My_Access = 1 Then
Imports System.Data.OleDb
#Else
Imports MySql.Data.MySqlClient
#End If

Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prepares text for a quoted SQL literal by doubling single quotes, so a'b becomes a''b. For
    ''' MySQL, backslashes are doubled first, because MySQL treats a backslash inside a literal as
    ''' an escape.
    ''' </summary>
    Private Function SqlText(ByVal Value As String) As String
        If DatabaseType = DBType.MySQL Then Value = Replace(Value, "\", "\\")
        Return Replace(Value, "'", "''")
    End Function
    ''' <summary>
    ''' With CmdSave enabled and Users_Check(3) set, the user is asked before closing: Cancel keeps
    ''' the form open and Yes saves first. Ok is set True beforehand so any other answer closes;
    ''' after a save, the form closes only if Ok is still True.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Msg As Integer
        If CmdSave.Enabled And Users_Check(3) Then
            Msg = MsgBox(LMessage(17), MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel + MsgBoxStyle.Question, STitle)
            If Msg = vbCancel Then Exit Sub
            Ok = True
            Cursor = Cursors.WaitCursor
            If Msg = vbYes Then S_Save(False)
            Cursor = Cursors.Default
            If Ok Then Close()
        Else
            Close()
        End If
    End Sub
    ''' <summary>
    ''' F10, F9 and F12 press Save, New and Exit by focusing the button and sending Enter, so each
    ''' button's own Click handler runs. F11 repeats the search for SFind.
    ''' </summary>
    Private Sub FrmSNA11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim J As Integer
        Dim K1 As Integer
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' The search starts one column right of the current cell and runs to the end of that
            ' row, then through each later row from column 0, since K1 is reset below. Hidden
            ' columns are skipped. Matching is a substring test on the displayed value, and the
            ' first hit becomes the current cell. Example: from row 3, column 4, the first cell
            ' tested is row 3, column 5.
            K1 = DG.CurrentCell.ColumnIndex + 1
            For J = DG.CurrentRow.Index To DG.RowCount - 1
                For K1 = K1 To DG.ColumnCount - 1
                    If Not DG.Columns.Item(K1).Visible Then GoTo ExitFor1
                    Ok = InStr(DG.Rows(J).Cells(K1).FormattedValue, SFind) <> 0
                    If Ok Then
                        DG.CurrentCell = DG.Rows(J).Cells(K1)
                        DG.Focus()
                        Exit Sub
                    End If
ExitFor1:
                Next K1
                K1 = 0
            Next J
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' dano is cleared before anything is filled so change handlers stay quiet. The currency,
    ''' payment, salesman and price lists are loaded before Fill_Card(True) assigns their text.
    ''' </summary>
    Private Sub FrmSNA11_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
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
    ''' <summary>
    ''' Audit decides whether MVAT is added into the net, so both summaries are recomputed; the
    ''' handler is ignored while loading.
    ''' </summary>
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        If Not dano Then Exit Sub
        Call SumNumbers(1)
        Call SumNumbers(2)
    End Sub
    ''' <summary>
    ''' Looks up the typed code among ACC_A accounts with Mos = 1. On a hit, it fills the name and
    ''' the account's discount, price, payment and salesman defaults. It then resets the DG2
    ''' accounts through Ins_To_Flex2(True) and copies the code into CCode, whose handler fills the
    ''' customer. On a miss or an empty code, the name, NumCode and CodeR are cleared.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Dim MData As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = " & "'" & SqlText(SCode.Text) & "'" & " And [Mos] = 1", "ACC_A", MData)
            If MData.Tables("ACC_A").Rows.Count > 0 Then
                CodeR = MData.Tables("ACC_A").Rows(0).Item("CodeR").ToString
                NumCode = MData.Tables("ACC_A").Rows(0).Item("Number").ToString
                SName.Text = MData.Tables("ACC_A").Rows(0).Item("Name").ToString
                Discount.Text = MData.Tables("ACC_A").Rows(0).Item("Discount").ToString
                TSale.Text = MData.Tables("ACC_A").Rows(0).Item("TSale").ToString
                TPay.Text = MData.Tables("ACC_A").Rows(0).Item("TPay").ToString
                ' KindR replaces the salesman only when the account has one.
                If MData.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then SalesMan.Text = MData.Tables("ACC_A").Rows(0).Item("KindR").ToString
                Call Ins_To_Flex2(True)
                CCode.Text = SCode.Text
            Else
                SName.Text = ""
                NumCode = 0
                CodeR = ""
            End If
            MData.Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CodeR = ""
        End If
    End Sub
    ''' <summary>
    ''' The name-to-code lookup runs only while the code box is empty. Setting SCode fires
    ''' SCode_TextChanged, which rewrites the name; this handler then does nothing, because SCode is
    ''' no longer empty.
    ''' </summary>
    Private Sub SName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        If SName.Text <> "" And SCode.Text = "" Then
            Dim MData As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = " & "'" & SqlText(SName.Text) & "'" & " And [Mos] = 1", "ACC_A", MData)
            If MData.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = MData.Tables("ACC_A").Rows(0).Item("Number").ToString
                SCode.Text = MData.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NumCode = 0
            End If
            MData.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Resolves the customer code to NCustomer and the customer name; a miss or an empty code
    ''' clears both.
    ''' </summary>
    Private Sub CCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        If CCode.Text <> "" Then
            Dim MData As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = " & "'" & SqlText(CCode.Text) & "'" & " And [Mos] = 1", "ACC_A", MData)
            If MData.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = MData.Tables("ACC_A").Rows(0).Item("Number").ToString
                Customer.Text = MData.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                Customer.Text = ""
                NCustomer = 0
            End If
            MData.Clear()
        Else
            Customer.Text = ""
            NCustomer = 0
        End If
    End Sub
    Private Sub Customer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Customer.TextChanged
        On Error Resume Next
        ' Reverse lookup, only while CCode is empty; setting CCode fires CCode_TextChanged, which
        ' fills the name again.
        If Customer.Text <> "" And CCode.Text = "" Then
            Dim MData As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = " & "'" & SqlText(Customer.Text) & "'" & " And [Mos] = 1", "ACC_A", MData)
            If MData.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = MData.Tables("ACC_A").Rows(0).Item("Number").ToString
                CCode.Text = MData.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NCustomer = 0
            End If
            MData.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Ignored while loading. Cash (نقدي) or a numeric TPay, which Ins_To_Flex2 uses as the payment
    ''' account, sets the paid amount SolD to the net SolNet. The 28, 45, 60 and 90 day terms set
    ''' PayTime to that day count; any other choice leaves PayTime as it was.
    ''' </summary>
    Private Sub TPay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If Not dano Then Exit Sub
        If TPay.Text = "نقدي" Or Val(TPay.Text) <> 0 Then SolD.Text = SolNet.Text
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
        Call SumNumbers(2)
    End Sub
    ''' <summary>
    ''' LRMoney and LSolM are kept on the same index as SMoney, so the three lists must hold
    ''' matching entries in the same order. The old SolM value is saved in MSolM before SolM takes
    ''' the entry from LSolM.
    ''' </summary>
    Private Sub Money_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub
    ''' <summary>
    ''' SolH is Discount percent of Total: Total 200 and Discount 5 give 10. Setting SolH fires
    ''' SolH_TextChanged, which recomputes the net.
    ''' </summary>
    Private Sub Discount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If Not dano Then Exit Sub
        SolH.Text = Math.Round((Val(Total.Text) * Val(Discount.Text)) / 100, Users_Digits)
    End Sub
    ''' <summary>
    ''' Net is Total - SolH + SolOther, plus MVAT when Audit is checked. Example: Total 200, SolH
    ''' 10, SolOther 5 and MVAT 30 give 195, or 225 with Audit checked.
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If Not dano Then Exit Sub
        If Not Audit.Checked Then
            SolNet.Text = Math.Round((Val(Total.Text) - Val(SolH.Text)) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round((Val(Total.Text) + MVAT - Val(SolH.Text)) + Val(SolOther.Text), Users_Digits)
        End If
        Call SumNumbers(1)
        Call SumNumbers(2)
    End Sub
    Private Sub SolD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        If Not dano Then Exit Sub
        Call SumNumbers(1)
        Call SumNumbers(2)
    End Sub
    ''' <summary>
    ''' SolM feeds only the second summary.
    ''' </summary>
    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If Not dano Then Exit Sub
        Call SumNumbers(2)
    End Sub
    ''' <summary>
    ''' Enter moves to the next control in these header fields.
    ''' </summary>
    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles _
            SDate.KeyDown, NumOrder.KeyDown, SalesMan.KeyDown, TSale.KeyDown, SMoney.KeyDown, SolM.KeyDown, RMoney.KeyDown, _
            SolD.KeyDown, TPay.KeyDown, SolH.KeyDown, SolOther.KeyDown, Discount.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
    End Sub
    ''' <summary>
    ''' F4 asks for an invoice number. If a Stock_F row has that NumInv and the current NoInv, it is
    ''' loaded through Fill_Card(True); no match leaves the form unchanged. The entered text stays
    ''' in SFind, so F11 then searches the grid for it as well.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            SFind = InputBox("... أدخل رقم الفاتورة", STitle, SFind)
            If SFind = "" Then Exit Sub
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = " & "'" & SqlText(SFind) & "' And [NoInv] = " & "'" & SqlText(NoInv) & "'"
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                If GDR.HasRows Then
                    NumRec = GDR.Item("Number")
                    GDR.Close()
                    Call Fill_Card(True)
                Else
                    GDR.Close()
                End If
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = " & "'" & SqlText(SFind) & "' And [NoInv] = " & "'" & SqlText(NoInv) & "'"
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()
                If AccessDR.HasRows Then
                    NumRec = AccessDR.Item("Number")
                    AccessDR.Close()
                    Call Fill_Card(True)
                Else
                    AccessDR.Close()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = " & "'" & SqlText(SFind) & "' And NoInv = " & "'" & SqlText(NoInv) & "'"
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()
                If MyDR.HasRows Then
                    NumRec = MyDR.Item("Number")
                    MyDR.Close()
                    Call Fill_Card(True)
                Else
                    MyDR.Close()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' F4 opens the FrmALA2 picker after passing the current code and name in the shared tCode and
    ''' tName. On OK or Yes, column 1 of the picked row becomes the code, which fires
    ''' SCode_TextChanged.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim F As New FrmALA2
            tCode = SCode.Text
            tName = SName.Text
            i = F.ShowDialog(Me)
            If i = DialogResult.OK Or i = DialogResult.Yes Then SCode.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
            F.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Enter on a resolved account whose customer is the account itself and which has no CodeR
    ''' opens the picker tagged "CodeR" to choose a customer code. Enter then moves on in either
    ''' case.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            If NCustomer = NumCode And CodeR = "" And Users_EmpChk(11) = True Then
                Dim F As New FrmALA2
                tCode = SCode.Text
                F.Tag = "CodeR"
                i = F.ShowDialog(Me)
                If i = DialogResult.OK Or i = DialogResult.Yes Then CCode.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
            End If
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Enter And NumCode = 0) And Users_EmpChk(11) = True Then
            Dim F As New FrmALA2
            tCode = SCode.Text
            tName = SName.Text
            i = F.ShowDialog(Me)
            If i = DialogResult.OK Or i = DialogResult.Yes Then SCode.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
        End If
    End Sub
    ''' <summary>
    ''' F4 opens the picker for the customer, and the chosen code fires CCode_TextChanged.
    ''' </summary>
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim F As New FrmALA2
            tCode = CCode.Text
            tName = Customer.Text
            i = F.ShowDialog(Me)
            If i = DialogResult.OK Or i = DialogResult.Yes Then CCode.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub Customer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim F As New FrmALA2
            tCode = CCode.Text
            tName = Customer.Text
            i = F.ShowDialog(Me)
            If i = DialogResult.OK Or i = DialogResult.Yes Then CCode.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
        End If
    End Sub
    ''' <summary>
    ''' Leaving PayTime seeds the first grid row with the user's default stock and group when those
    ''' cells are empty.
    ''' </summary>
    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If
    End Sub
    ''' <summary>
    ''' Enter commits Text1 into the cell it was opened for and moves on. Escape hides it without
    ''' committing. Up and Down commit and then move the grid row.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                ' When CCell returns -1 for the current column, the cursor wraps to the next row
                ' at the column CCell gives for -1. That row inherits columns 0 and 1 from the row
                ' just left when they are empty; column 1 is copied only if Users_Group is set.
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
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    ''' <summary>
    ''' Same commit and navigation as Text1_KeyDown, for the list editor; Up and Down are left to
    ''' the combo box.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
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
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Same commit and navigation for the date picker; Escape hides it and leaves the cell
    ''' unchanged.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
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
            Case Keys.Escape
                bDoNotEdit = False
                TDate.Visible = False
                DG.Focus()
        End Select
    End Sub
End Class
