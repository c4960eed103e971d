' Drives the invoice form's own events: loading, closing with an optional save, function-key
' shortcuts, header account lookups and the chain of money fields. Each code/name pair resolves
' against ACC_A rows with Mos = 1 in both directions: SCode/SName for the account and
' CCode/Customer for the customer. Picker dialogs write only the code box, so that box's
' TextChanged handler does the lookup. Money fields recalculate each other and then call
' SumNumbers, but only while dano is True, and Load sets it False before filling the record. The
' editor overlays Text1, ACombo1 and TDate commit into grid DG through PSetCellValue and then move
' the current cell.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Closing asks about saving only when CmdSave is enabled and Users_Check(3) is True; otherwise
    ''' the form closes at once. Cancel keeps the form open and No closes without saving.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim msg As Integer

        If CmdSave.Enabled = True And Users_Check(3) = True Then
            msg = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.YesNoCancel, STitle)
            If msg = vbCancel Then Exit Sub
            ' Ok is preset so that answering No still reaches Close; after Yes, the form closes
            ' only if Ok is still True once S_Save(False) returns.
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If msg = vbYes Then S_Save(False)
            Me.Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmSNE11_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim r As Integer, c As Integer, j As Integer
        ' Each shortcut works by focusing the button and sending Enter, which clicks it, so a
        ' shortcut does nothing while its button is disabled. F12 always reaches CmdExit and so
        ' passes through the same save prompt.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' F11 finds the next cell whose formatted text contains SFind. It starts one column
            ' right of the current cell, scans visible columns left to right, then continues from
            ' column 0 on each later row, and stops at the first hit. There is no wrap to the top,
            ' and no match changes nothing. Example: from row 3, column 4 it tries row 3 columns 5
            ' onward, then row 4 from column 0.
            c = DG.CurrentCell.ColumnIndex + 1
            For j = DG.CurrentRow.Index To DG.RowCount - 1
                For r = c To DG.ColumnCount - 1
                    If DG.Columns(r).Visible = False Then Continue For
                    ' The shared Ok flag is overwritten by each comparison here.
                    Ok = InStr(DG.Rows(j).Cells(r).FormattedValue, SFind) <> 0
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(j).Cells(r)
                        DG.Focus()
                        Exit Sub
                    End If
                Next
                ' Every row after the starting one is scanned from its first column.
                c = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    ''' <summary>
    ''' dano is cleared first so that the field changes made while filling the record do not start
    ''' recalculations. NumRec is taken from T_NumRec to pick the record that Fill_Card(True) loads,
    ''' and the lists are filled before it.
    ''' </summary>
    Private Sub FrmSNE11_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        Auto_Size()

        ' SFind starts empty, so F11 does nothing until F4 in NumInv sets it.
        SFind = "" : NumRec = T_NumRec
        Read_Money(SMoney, LRMoney, LSolM)
        Add_TPay(TPay)
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_TSale(TSale)

        Fill_Card(True)
        FillDataSetAndView() : ShowPosition()
    End Sub
    Private Sub Audit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged

        ' Both totals are rerun only after loading has finished, when dano is True.
        If dano = False Then Exit Sub
        SumNumbers(1, False) : SumNumbers(2, False)
    End Sub
    ''' <summary>
    ''' An exact code match fills the account name, discount, sale and pay types, and the salesman
    ''' when KindR is not empty. It then calls Ins_To_Flex2(True) and copies the code into CCode,
    ''' whose own handler makes the same account the customer. A miss or an empty box clears SName,
    ''' NumCode and CodeR but leaves Discount, TSale, TPay and CCode as they were. The first row
    ''' wins if codes repeat.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        Dim ss As New DataSet
        If SCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ss)
            If ss.Tables("ACC_A").Rows.Count > 0 Then
                CodeR = ss.Tables("ACC_A").Rows(0)("CodeR").ToString
                NumCode = ss.Tables("ACC_A").Rows(0)("Number").ToString
                ' Setting SName fires SName_TextChanged, which does nothing while SCode is filled,
                ' so the two lookups do not loop.
                SName.Text = ss.Tables("ACC_A").Rows(0)("Name").ToString
                ' Setting Discount fires Discount_TextChanged, which recomputes SolH when dano is
                ' True.
                Discount.Text = ss.Tables("ACC_A").Rows(0)("Discount").ToString
                TSale.Text = ss.Tables("ACC_A").Rows(0)("TSaleE").ToString
                TPay.Text = ss.Tables("ACC_A").Rows(0)("TPayE").ToString
                If ss.Tables("ACC_A").Rows(0)("KindR").ToString <> "" Then SalesMan.Text = ss.Tables("ACC_A").Rows(0)("KindR").ToString
                Ins_To_Flex2(True) : CCode.Text = SCode.Text
            Else
                SName.Text = "" : NumCode = 0 : CodeR = ""
            End If
            ss.Clear()
        Else
            SName.Text = "" : NumCode = 0 : CodeR = ""
        End If
    End Sub
    ''' <summary>
    ''' Searches by name only while SCode is empty. On a hit it writes the code into SCode, and
    ''' SCode_TextChanged then fills the other fields. On a miss NumCode becomes 0 and SCode stays
    ''' empty.
    ''' </summary>
    Private Sub SName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        Dim ss As New DataSet
        If SName.Text <> "" And SCode.Text = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ss)
            If ss.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = ss.Tables("ACC_A").Rows(0)("Number").ToString
                SCode.Text = ss.Tables("ACC_A").Rows(0)("Code").ToString
            Else
                NumCode = 0
            End If
            ss.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Does the same code lookup for the customer pair, setting NCustomer and Customer. Setting
    ''' Customer fires Customer_TextChanged, which stops because CCode is filled.
    ''' </summary>
    Private Sub CCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        Dim ss As New DataSet
        If CCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ss)
            If ss.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = ss.Tables("ACC_A").Rows(0)("Number").ToString
                Customer.Text = ss.Tables("ACC_A").Rows(0)("Name").ToString
            Else
                Customer.Text = "" : NCustomer = 0
            End If
            ss.Clear()
        Else
            Customer.Text = "" : NCustomer = 0
        End If
    End Sub
    ''' <summary>
    ''' Reverse lookup for the customer, used only while CCode is empty; a hit sets CCode, which
    ''' triggers CCode_TextChanged.
    ''' </summary>
    Private Sub Customer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Customer.TextChanged
        On Error Resume Next
        Dim ss As New DataSet
        If Customer.Text <> "" And CCode.Text = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(Customer.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ss)
            If ss.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = ss.Tables("ACC_A").Rows(0)("Number").ToString
                CCode.Text = ss.Tables("ACC_A").Rows(0)("Code").ToString
            Else
                NCustomer = 0
            End If
            ss.Clear()
        End If
    End Sub
    Private Sub TPay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        ' Val reads leading digits, so a pay type starting with a number counts here, but "Bill 28
        ' Days" gives 0 and is not copied. Only "Cash" or a numeric start copies SolNet into SolD.
        If TPay.Text = "Cash" Or Val(TPay.Text) <> 0 Then SolD.Text = SolNet.Text
        ' Only the four bill types set a day count; any other type leaves PayTime unchanged.
        If TPay.Text = "Bill 28 Days" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "Bill 45 Days" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "Bill 60 Days" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "Bill 90 Days" Then
            PayTime.Text = 90
        End If
        SumNumbers(1, True) : SumNumbers(2, False)
    End Sub
    Private Sub Money_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' The old rate is kept in MSolM before SolM is overwritten a few lines later. This handler
        ' has no dano guard, so it also runs while the lists are filled.
        MSolM = Val(SolM.Text)
        ' The three combos are kept in step by index, so LRMoney and LSolM must list their items
        ' in the same order as SMoney.
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text : RMoney.Text = LRMoney.Text
    End Sub
    Private Sub Discount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        ' SolH is the discount percent of Total, rounded to Users_Digits places. Example: Total
        ' 250 and Discount 10 give SolH 25, and that change fires SolH_TextChanged, which
        ' recomputes SolNet.
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub
    ''' <summary>
    ''' Runs for both SolH and SolOther. SolNet = Total - SolH + SolOther, plus MVAT when Audit is
    ''' checked. Example: Total 250, SolH 25 and SolOther 5 give 230; with Audit checked and MVAT 35
    ''' they give 265.
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If dano = False Then Exit Sub
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        End If
        SumNumbers(1, False) : SumNumbers(2, False)
    End Sub
    Private Sub SolD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        If dano = False Then Exit Sub
        SumNumbers(1, False) : SumNumbers(2, False)
    End Sub
    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        SumNumbers(2, False)
    End Sub
    ''' <summary>
    ''' Enter moves to the next control in these header fields.
    ''' </summary>
    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumOrder.KeyDown, Pay.KeyDown, SDate.KeyDown, TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, SMoney.KeyDown, TPay.KeyDown, SalesMan.KeyDown, Discount.KeyDown, SolH.KeyDown, SolOther.KeyDown, SolD.KeyDown
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    ''' <summary>
    ''' F4 asks for an invoice number and looks it up in Stock_F among rows whose NoInvE equals
    ''' NoInv (Nothing is sent as ""). A hit makes that row's Number the current record and reloads
    ''' it with Fill_Card(True); a miss keeps the current record. SFind keeps the entered text, so a
    ''' later F11 searches the grid for it.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            ' InputBox returns "" on Cancel, so cancelling ends here.
            SFind = InputBox("Enter invoice no. ...", STitle, SFind)
            If SFind = "" Then Exit Sub
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = @NumInv And [NoInvE] = @NoInvE"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@NumInv", SFind)
                GSQLCmd.Parameters.AddWithValue("@NoInvE", If(NoInv, ""))
                ' The reader and parameters are closed and cleared on both paths, because the
                ' command and reader objects are shared with other handlers.
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                If GDR.HasRows Then
                    NumRec = GDR.Item("Number") : GDR.Close() : GSQLCmd.Parameters.Clear()
                    Fill_Card(True)
                Else
                    GDR.Close() : GSQLCmd.Parameters.Clear()
                End If
            ElseIf DatabaseType = DBType.Access Then
                ' OleDb binds ? placeholders by position, so these two parameters must be added in
                ' this order; their names are ignored.
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = ? And [NoInvE] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@NumInv", SFind)
                AccessCmd.Parameters.AddWithValue("@NoInvE", If(NoInv, ""))
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                If AccessDR.HasRows Then
                    NumRec = AccessDR.Item("Number") : AccessDR.Close() : AccessCmd.Parameters.Clear()
                    Fill_Card(True)
                Else
                    AccessDR.Close() : AccessCmd.Parameters.Clear()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = @NumInv And NoInvE = @NoInvE"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@NumInv", SFind)
                MySQLCmd.Parameters.AddWithValue("@NoInvE", If(NoInv, ""))
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
                If MyDR.HasRows Then
                    NumRec = MyDR.Item("Number") : MyDR.Close() : MySQLCmd.Parameters.Clear()
                    Fill_Card(True)
                Else
                    MyDR.Close() : MySQLCmd.Parameters.Clear()
                End If
            End If
        End If
    End Sub
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim U As New FrmALE2
            ' The current code and name go through the shared tCode and tName before the picker
            ' opens. F4 works only when Users_EmpChk(11) is True.
            tCode = SCode.Text : tName = SName.Text
            i = U.ShowDialog(Me)
            ' OK or Yes is taken as a choice. Column 1 of the picked row is the code, and setting
            ' SCode fires the account lookup.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = U.DG.Item(1, U.DG.CurrentRow.Index).Value
            U.Dispose()
        End If
    End Sub
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        Dim U As FrmALE2
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            ' Enter on a resolved account whose customer is the same account (NCustomer = NumCode)
            ' and whose CodeR is empty opens the picker with Tag "CodeR". The chosen code goes
            ' into CCode, and focus then moves on.
            If NCustomer = NumCode And CodeR = "" And Users_EmpChk(11) Then
                U = New FrmALE2
                tCode = SCode.Text : U.Tag = "CodeR" : i = U.ShowDialog(Me)
                If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = U.DG.Item(1, U.DG.CurrentRow.Index).Value
            End If
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_EmpChk(11) Then
            U = New FrmALE2
            tCode = SCode.Text : tName = SName.Text : i = U.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = U.DG.Item(1, U.DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim U As New FrmALE2
            ' The chosen code is written to CCode, and CCode_TextChanged fills the customer name.
            tCode = CCode.Text : tName = Customer.Text : i = U.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = U.DG.Item(1, U.DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub Customer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim U As New FrmALE2
            ' The customer name box also writes its pick into CCode, so both customer fields
            ' resolve through the same lookup.
            tCode = CCode.Text : tName = Customer.Text : i = U.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = U.DG.Item(1, U.DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            ' Leaving PayTime seeds the first grid row's columns 0 and 1 with Users_Stock and
            ' Users_Group. An unset cell compares equal to "" in VB, so a blank cell is filled
            ' too.
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If
    End Sub
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Enter first commits the overlay into cell LastCol/LastRow. When CCell returns -1
                ' for the current column, the cursor goes to the next row at column CCell(DG, -1);
                ' otherwise it goes to the returned column in the same row.
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value : gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    ' Blank columns 0 and 1 of the new row inherit the previous row's values,
                    ' column 1 only when Users_Group is set. Example: from row 2, row 3 gets row
                    ' 2's column 0 value if its own is blank.
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape discards the overlay text without writing it to the grid, and clears
                ' bDoNotEdit so a later grid click does not commit it.
                bDoNotEdit = False : Text1.Visible = False : DG.Focus()
            Case Keys.Up
                PSetCellValue(LastCol, LastRow)
                ' Up and Down commit the edit and then hand the arrow key to the grid to change
                ' rows.
                DG.Focus() : SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG.Focus() : SendKeys.Send("{Down}")
        End Select
    End Sub
    ''' <summary>
    ''' Follows the same Enter and Escape steps as Text1. Arrow keys are not caught here, so they
    ''' stay with the combo's own list.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value : gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False : ACombo1.Visible = False : DG.Focus()
        End Select
    End Sub
    ''' <summary>
    ''' Follows the same commit-and-move steps for the date editor; Escape hides it without writing
    ''' the value.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value : gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False : TDate.Visible = False : DG.Focus()
        End Select

    End Sub
End Class
