' Handles the form's events: loading, closing with a save prompt, function-key shortcuts,
' Enter-as-Tab, account lookups in ACC_A, recalculation after edits, note search and the editors
' laid over grid DG. Load sets dano False and Fill_Card(True) later turns it on; most
' recalculating handlers return early while it is False. Code and name boxes drive each other: a
' code fills its name, and a name typed while the code is empty fills the code, whose own handler
' then completes the rest. The FrmALA2 picker receives tCode/tName, and a chosen value is read
' from column 1 of its grid.
Imports System.Math
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Imports SALES.MdlConnection

Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The prompt appears only when Save is enabled and Users_Check(3) holds. Cancel stays on the
    ''' form, Yes saves with S_Save(False) and No closes without saving. Ok is preset True, and the
    ''' form closes only if Ok is still True after the optional save.
    ''' </summary>
    Private Sub CmdExit_Click(sender As System.Object, e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled And Users_Check(3) Then
            Dim Da As Integer = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, STitle) : If Da = vbCancel Then Exit Sub
            Ok = True
            Cursor = Cursors.WaitCursor : If Da = vbYes Then S_Save(False)
            Cursor = Cursors.Default : If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmSNA15_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F10, F9 and F12 press their buttons by focusing them and sending Enter; F11 repeats the
        ' last search text SFind across the grid.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' The search starts one column right of the current cell, then scans later rows from
            ' column 0, skipping hidden columns. InStr's nonzero position converts to True, so the
            ' first cell whose displayed text contains SFind becomes current; with no hit the
            ' selection stays put.
            Dim j As Integer = DG.CurrentCell.ColumnIndex + 1
            For i As Integer = DG.CurrentRow.Index To DG.RowCount - 1
                For j = j To DG.ColumnCount - 1
                    If DG.Columns.Item(j).Visible = False Then Continue For
                    Ok = InStr(DG.Rows(i).Cells(j).FormattedValue, SFind)
                    If Ok = True Then DG.CurrentCell = DG.Rows(i).Cells(j) : DG.Focus() : Exit Sub
                Next j
                ' Resetting j makes every row after the first start at column 0.
                j = 0
            Next i
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' Enter in any of these header fields moves focus to the next control, as Tab would.
    ''' </summary>
    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, SMoney.KeyDown, NumOrder.KeyDown, TPay.KeyDown, Discount.KeyDown, SolH.KeyDown, SolOther.KeyDown, SolD.KeyDown, SalesMan.KeyDown, Pay.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    Private Sub FrmSNA15_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        ' dano is False while the lists are filled so their change events do not recalculate.
        ' T_NumRec chooses which record Fill_Card(True) opens.
        dano = False : Auto_Size()
        SFind="" : NumRec=T_NumRec
        Read_Money(SMoney, LRMoney, LSolM)
        Add_TPay(TPay) : Read_Text(SalesMan, "Stock_F", "SalesMan") : Read_TSale(TSale)
        Fill_Card(True) : FillDataSetAndView() : ShowPosition() : End Sub
    Private Sub Audit_CheckedChanged(sender As Object, e As System.EventArgs) Handles Audit.CheckedChanged
        If dano = False Then Exit Sub
        ' Audit decides whether MVAT is counted, so both totals are recomputed when it changes.
        SumNumbers(1, False) : SumNumbers(2, False) : End Sub
    Private Sub SCode_TextChanged(sender As Object, e As System.EventArgs) Handles SCode.TextChanged
        ' A code that matches an ACC_A row with Mos = 1 fills the name, discount, sale type and
        ' payment type, plus the salesman when KindR is not empty. It then rebuilds DG2 with CH
        ' True so default accounts are reapplied, and copies the code to CCode, whose handler
        ' fills the customer. Quotes are doubled so a code containing an apostrophe stays inside
        ' the literal.
        On Error Resume Next
        If SCode.Text <> "" Then
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then 'إذا كان البحث يعطي نتيجة
                CodeR = DS.Tables("ACC_A").Rows(0).Item("CodeR").ToString : NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString : Discount.Text = DS.Tables("ACC_A").Rows(0).Item("Discount").ToString
                TSale.Text = DS.Tables("ACC_A").Rows(0).Item("TSale").ToString : TPay.Text = DS.Tables("ACC_A").Rows(0).Item("TPay").ToString
                If DS.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then SalesMan.Text = DS.Tables("ACC_A").Rows(0).Item("KindR").ToString
                Ins_To_Flex2(True) : CCode.Text = SCode.Text
            Else
                SName.Text = "" : NumCode = 0 : CodeR = ""
            End If
            DS.Clear()
        Else
            SName.Text = "" : NumCode = 0 : CodeR = "" : End If : End Sub
    Private Sub SName_TextChanged(sender As Object, e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        ' The name lookup runs only while SCode is empty. The SCode it sets triggers
        ' SCode_TextChanged, and since SCode is then not empty, the SName change made there does
        ' not query again.
        If SName.Text <> "" And SCode.Text = "" Then
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then 'إذا كان البحث يعطي نتيجة
                NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString : SCode.Text = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NumCode = 0 : End If : DS.Clear() : End If : End Sub
    Private Sub CCode_TextChanged(sender As Object, e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        ' Picking a customer code fills NCustomer and the customer name; an unknown or empty code
        ' clears both.
        If CCode.Text <> "" Then
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then 'إذا كان البحث يعطي نتيجة
                NCustomer = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                Customer.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                Customer.Text = "" : NCustomer = 0
            End If : DS.Clear()
        Else
            Customer.Text = "" : NCustomer = 0 : End If : End Sub
    Private Sub Customer_TextChanged(sender As Object, e As System.EventArgs) Handles  Customer.TextChanged
        On Error Resume Next
        ' As with SName, the lookup by name runs only while CCode is empty, and a match writes
        ' CCode, which re-runs the code lookup.
        If Customer.Text <> "" And CCode.Text = "" Then
            Dim DS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(Customer.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then 'إذا كان البحث يعطي نتيجة
                NCustomer = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                CCode.Text = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NCustomer = 0
            End If : DS.Clear() : End If : End Sub
    Private Sub TPay_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        ' Cash, or a numeric account in TPay, makes the cash amount equal the net SolNet. The four
        ' term options set PayTime to the day count in their text (28, 45, 60 or 90), and any
        ' other choice leaves it unchanged.
        If TPay.Text = "نقدي" Or Val(TPay.Text) <> 0 Then SolD.Text = SolNet.Text
        If TPay.Text = "الفاتورة 28 يوم" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "الفاتورة 45 يوم" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "الفاتورة 60 يوم" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "الفاتورة 90 يوم" Then
            PayTime.Text = 90 : End If
        SumNumbers(1, False) : SumNumbers(2, False) : End Sub
    Private Sub Money_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' MSolM keeps the exchange rate from before the switch. LRMoney and LSolM follow SMoney's
        ' index, so choosing the third currency copies the third entries into RMoney and SolM.
        ' This handler has no dano guard.
        MSolM = Val(SolM.Text) : LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text : RMoney.Text = LRMoney.Text : End Sub
    Private Sub Discount_TextChanged(sender As Object, e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        ' The discount is a percentage of Total: Total 200 and Discount 5 give SolH 10, rounded to
        ' Users_Digits.
        SolH.Text = Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits) : End Sub
    Private Sub SolH_TextChanged(sender As Object, e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If dano = False Then Exit Sub
        ' Net = Total − SolH + SolOther, plus MVAT when Audit is checked: with Total 200, SolH 10,
        ' SolOther 3 and MVAT 30, that is 223 checked or 193 unchecked.
        If Audit.Checked = False Then
            SolNet.Text = Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else : SolNet.Text = Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits) : End If
        SumNumbers(1, False) : SumNumbers(2, False) : End Sub
    Private Sub SolD_TextChanged(sender As Object, e As System.EventArgs) Handles SolD.TextChanged
        If dano = False Then Exit Sub
        SumNumbers(1, False) : SumNumbers(2, False) : End Sub
    Private Sub SolM_TextChanged(sender As Object, e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        ' Only the second total depends on the exchange rate, so only SumNumbers(2) is rerun.
        SumNumbers(2, False) : End Sub
    Private Sub NumInv_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        ' F4 asks for a note number, pre-filled with the last search, which F11 also reuses. The
        ' lookup matches NumInv within the current NoInv, and the reader is closed before
        ' Fill_Card(True) reloads the form for the found Number. With no match nothing changes.
        If e.KeyCode = Keys.F4 Then
            SFind = InputBox("... أدخل رقم المذكرة", STitle, SFind)
            ' An empty entry cancels the search.
            If SFind = "" Then Exit Sub
            If DatabaseType = DBType.SqlServer Then 'SQL
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInv] = '" & NoInv & "'"
                GDR = GSQLCmd.ExecuteReader() : GDR.Read()
                If GDR.HasRows = True Then NumRec = GDR("Number") : GDR.Close() : Fill_Card(True) Else GDR.Close()
            ElseIf DatabaseType = DBType.Access Then 'ACCESS
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInv] = '" & NoInv & "'"
                AccessDR = AccessCmd.ExecuteReader() : AccessDR.Read()
                If AccessDR.HasRows = True Then NumRec = AccessDR("Number") : AccessDR.Close() : Fill_Card(True) Else AccessDR.Close()
            ElseIf DatabaseType = DBType.MySQL Then 'MySQL
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = '" & MySqlHelper.EscapeString(SFind) & "' And NoInv = '" & NoInv & "'"
                MyDR = MySQLCmd.ExecuteReader() : MyDR.Read()
                If MyDR.HasRows = True Then NumRec = MyDR("Number") : MyDR.Close() : Fill_Card(True) Else MyDR.Close()
            End If
        End If : End Sub
    Private Sub SCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        ' With permission 11, the picker opens on the current code and name; OK or Yes writes the
        ' choice into SCode, which runs the lookup.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Frm As New FrmALA2 : tCode = SCode.Text : tName = SName.Text : i = Frm.ShowDialog(Me)
            ' Column 1 of the picker grid holds the account code.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            Frm.Dispose()
        End If
    End Sub
    Private Sub SName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' Enter on a resolved name tabs onward. Before that, when the customer is the same account
        ' as the supplier (NCustomer = NumCode) and CodeR is empty, it opens the picker tagged
        ' "CodeR" so a customer code can be chosen into CCode.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            If (NCustomer = NumCode) And CodeR = "" And Users_EmpChk(11) Then
                Dim Frm As New FrmALA2 : tCode = SCode.Text : Frm.Tag = "CodeR"
                i = Frm.ShowDialog(Me)
                If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
                Frm.Dispose()
            End If
            SendKeys.Send("{TAB}") : Exit Sub : End If
        ' And binds tighter than Or, so this means F4, or Enter with no resolved account, and both
        ' need permission 11.
        If (e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Enter And NumCode = 0) And Users_EmpChk(11) Then
            Dim Frm As New FrmALA2 : tCode = SCode.Text : tName = SName.Text : i = Frm.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            Frm.Dispose()
        End If
    End Sub
    Private Sub CCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        ' The customer picker starts from CCode/Customer and writes its choice to CCode, which
        ' fills the customer.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Frm As New FrmALA2 : tCode = CCode.Text : tName = Customer.Text : i = Frm.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            Frm.Dispose()
        End If : End Sub
    Private Sub Customer_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Frm As New FrmALA2 : tCode = CCode.Text : tName = Customer.Text : i = Frm.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            Frm.Dispose()
        End If : End Sub
    Private Sub PayTime_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        ' Besides tabbing on, Enter seeds DG row 0's columns 0 and 1 with the user's default stock
        ' and group when they are empty.
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If : End Sub
    Private Sub Text1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        ' Enter commits the overlay editor's value to cell (LastCol, LastRow) and moves to the
        ' column CCell returns. When CCell returns -1, it moves to the next row at column
        ' CCell(DG, -1). Escape hides the editor without committing, and Up/Down commit before
        ' moving.
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow) : DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i <> -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                Else
                    ' Columns 0 and 1 of the row being left are saved first so that empty cells of
                    ' the new row inherit them; column 1 is copied only when Users_Group is set.
                    gStr = DG(0, DG.CurrentRow.Index).Value : gStr1 = DG(1, DG.CurrentRow.Index).Value : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                End If
            Case Keys.Escape : bDoNotEdit = False : Text1.Visible = False : DG.Focus()
            Case Keys.Up : PSetCellValue(LastCol, LastRow) : DG.Focus() : SendKeys.Send("{Up}")
            Case Keys.Down : PSetCellValue(LastCol, LastRow) : DG.Focus() : SendKeys.Send("{Down}") : End Select : End Sub
    Private Sub ACombo1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        ' The combo overlay follows the same Enter/Escape rules as Text1 but does not handle
        ' Up/Down, so arrows stay with the list.
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow) : DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i <> -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                Else
                    gStr = DG(0, DG.CurrentRow.Index).Value : gStr1 = DG(1, DG.CurrentRow.Index).Value : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                End If
            Case Keys.Escape : bDoNotEdit = False : ACombo1.Visible = False : DG.Focus()
        End Select : End Sub
    Private Sub TDate_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        ' The date overlay uses the same commit-and-advance logic, carrying columns 0 and 1 into
        ' the next row.
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow) : DG.Focus() : i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i <> -1 Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                Else
                    gStr = DG(0, DG.CurrentRow.Index).Value : gStr1 = DG(1, DG.CurrentRow.Index).Value : DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG(0, DG.CurrentRow.Index).Value = "" Then DG(0, DG.CurrentRow.Index).Value = gStr
                    If DG(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG(1, DG.CurrentRow.Index).Value = gStr1
                End If
            Case Keys.Escape : bDoNotEdit = False : TDate.Visible = False : DG.Focus()
        End Select : End Sub
End Class
