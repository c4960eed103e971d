' Handles the events of the returned-sales invoice form: loading, closing, keyboard shortcuts,
' account and customer lookups, and recalculation when payment, discount and currency fields
' change. Load fills the combos, calls Fill_Card(True) for T_NumRec and then builds the grid view;
' most recalculation handlers do nothing until Fill_Card sets dano. SCode, SName, CCode and
' Customer look each other up in ACC_A rows with Mos = 1 and write back into their partner box,
' which fires the partner's handler; the checks on empty text stop the chain. F4 opens the FrmALE2
' picker or an invoice search, and Text1, ACombo1 and TDate commit in-grid edits to DG.
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' With a pending save and Users_Check(3), asks whether to save first. Cancel keeps the form
    ''' open and No closes it, because Ok is preset True. Yes closes it only if Ok is still True
    ''' after S_Save returns. Without that condition the form closes at once.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Answer As Integer
        If CmdSave.Enabled And Users_Check(3) Then
            Answer = MsgBox(LMessage(17), MsgBoxStyle.Question Or MsgBoxStyle.YesNoCancel, STitle)
            If Answer = MsgBoxResult.Cancel Then Exit Sub
            Ok = True
            Cursor = Cursors.WaitCursor
            If Answer = MsgBoxResult.Yes Then
                Call S_Save(False)
            End If
            Cursor = Cursors.Default
            If Ok Then Close()
        Else
            Close()
        End If
    End Sub

    ''' <summary>
    ''' F10, F9 and F12 focus their button and send Enter, so the button acts as if clicked. F10 and
    ''' F9 work only while their button is enabled; F12 has no such check.
    ''' </summary>
    Private Sub FrmSNE12_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim J, K, M, N As Integer
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' The search starts one column right of the current cell and runs to the end of that
            ' row, then restarts at column 0 on each following row. It stops at the last row
            ' without wrapping to the top. From row 3, column 2 it checks row 3 from column 3
            ' onward, then row 4 from column 0.
            K = DG.CurrentCell.ColumnIndex + 1
            M = DG.CurrentRow.Index
            N = DG.RowCount - 1
            For J = M To N
                For K = K To DG.ColumnCount - 1
                    If DG.Columns.Item(K).Visible = False Then Continue For
                    ' A nonzero InStr position counts as a match; hidden columns are skipped.
                    Ok = InStr(DG.Rows.Item(J).Cells(K).FormattedValue, SFind)
                    If Ok Then
                        DG.CurrentCell = DG.Rows.Item(J).Cells(K)
                        DG.Focus()
                        Exit Sub
                    End If
                Next
                K = 0
            Next

        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If

    End Sub

    Private Sub FrmSNE12_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' dano is cleared before any field is filled, so the guarded change handlers stay idle
        ' until Fill_Card finishes.
        dano = False
        Call Auto_Size()

        SFind = ""

        NumRec = T_NumRec
        ' SMoney, LRMoney and LSolM are filled together. Money_SelectedIndexChanged keeps them
        ' aligned by index, so their item orders must correspond.
        Read_Money(SMoney, LRMoney, LSolM)
        Add_TPay(TPay)
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_TSale(TSale)
        ' Fill_Card(True) resets the account and customer fields and loads the record for NumRec,
        ' taken from T_NumRec above; the grid view is built afterwards.
        Fill_Card(True)
        Call FillDataSetAndView()
        ShowPosition()
    End Sub

    ''' <summary>
    ''' Audit changes where MVAT enters the totals, so both sums are redone; nothing happens while
    ''' loading.
    ''' </summary>
    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        If dano = False Then Exit Sub
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Looks up the account code among ACC_A rows with Mos = 1. On a match it copies the account's
    ''' name, discount, sale and payment types and KindR into the form, rebuilds DG2 with CH True,
    ''' and copies the code into CCode, which fires the customer lookup. A blank or unknown code
    ''' clears only SName, NumCode and CodeR.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        Dim DataSet9 As New DataSet

        If SCode.Text <> "" Then

            ' Single quotes are doubled so the code fits inside the quoted SQL literal.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SCode.Text.Replace("'", "''") & "' And [Mos] = 1", "ACC_A", DataSet9)

            If DataSet9.Tables("ACC_A").Rows.Count > 0 Then
                ' SName_KeyDown checks this CodeR before it offers a separate customer code.
                CodeR = DataSet9.Tables("ACC_A").Rows(0).Item("CodeR").ToString
                NumCode = DataSet9.Tables("ACC_A").Rows(0).Item("Number").ToString
                SName.Text = DataSet9.Tables("ACC_A").Rows(0).Item("Name").ToString
                Discount.Text = DataSet9.Tables("ACC_A").Rows(0).Item("Discount").ToString
                TSale.Text = DataSet9.Tables("ACC_A").Rows(0).Item("TSaleE").ToString
                TPay.Text = DataSet9.Tables("ACC_A").Rows(0).Item("TPayE").ToString
                ' SalesMan changes only when the account has a non-empty KindR.
                If DataSet9.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then SalesMan.Text = DataSet9.Tables("ACC_A").Rows(0).Item("KindR").ToString
                ' Ins_To_Flex2 runs with the new SCode, SName and TPay already in place, and CH
                ' True resets the default accounts in DG2.
                Call Ins_To_Flex2(True)
                CCode.Text = SCode.Text
            Else
                ' Clearing SName here starts no name search, because SName_TextChanged searches
                ' only when SName is non-empty and SCode is empty.
                SName.Text = ""
                NumCode = 0
                CodeR = ""
            End If
            DataSet9.Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CodeR = ""
        End If
    End Sub

    ''' <summary>
    ''' Looks an account up by name, but only while SCode is empty; with several accounts of the
    ''' same name, the first returned row is used. Writing SCode fires SCode_TextChanged, and
    ''' because SCode is then non-empty, this handler doesn't search again.
    ''' </summary>
    Private Sub SName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        Dim DataSet9 As New DataSet

        If SName.Text <> "" And SCode.Text = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & SName.Text.Replace("'", "''") & "' And [Mos] = 1", "ACC_A", DataSet9)
            If DataSet9.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = DataSet9.Tables("ACC_A").Rows(0).Item("Number").ToString
                SCode.Text = DataSet9.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NumCode = 0
            End If
            DataSet9.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Looks up the customer in the same way: a match sets NCustomer and Customer, and anything
    ''' else clears both. Setting Customer doesn't loop back, because Customer_TextChanged searches
    ''' only while CCode is empty.
    ''' </summary>
    Private Sub CCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        Dim DataSet9 As New DataSet

        If CCode.Text <> "" Then

            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & CCode.Text.Replace("'", "''") & "' And [Mos] = 1", "ACC_A", DataSet9)


            If DataSet9.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = DataSet9.Tables("ACC_A").Rows(0).Item("Number").ToString
                Customer.Text = DataSet9.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                Customer.Text = ""
                NCustomer = 0
            End If
            DataSet9.Clear()
        Else
            Customer.Text = ""
            NCustomer = 0
        End If
    End Sub

    ''' <summary>
    ''' Looks the customer up by name, but only while CCode is empty; writing CCode fires
    ''' CCode_TextChanged to confirm the code.
    ''' </summary>
    Private Sub Customer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Customer.TextChanged
        On Error Resume Next

        Dim DataSet9 As New DataSet

        If Customer.Text <> "" And CCode.Text = "" Then
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Customer.Text.Replace("'", "''") & "' And [Mos] = 1", "ACC_A", DataSet9)
            If DataSet9.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = DataSet9.Tables("ACC_A").Rows(0).Item("Number").ToString
                CCode.Text = DataSet9.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NCustomer = 0
            End If
            DataSet9.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Cash, or a numeric TPay (which Ins_To_Flex2 treats as an account code), means the whole net
    ''' amount is paid, so SolNet is copied to SolD. The Bill choices set PayTime to their day
    ''' count; any other choice leaves PayTime unchanged.
    ''' </summary>
    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        If TPay.Text = "Cash" Or Val(TPay.Text) <> 0 Then SolD.Text = SolNet.Text
        If TPay.Text = "Bill 28 Days" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "Bill 45 Days" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "Bill 60 Days" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "Bill 90 Days" Then
            PayTime.Text = 90
        End If
        Call SumNumbers(1, True)
        Call SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' MSolM keeps the old SolM rate before it is replaced. Moving LRMoney and LSolM to the index
    ''' of SMoney picks the matching currency label and rate, which are copied into RMoney and SolM;
    ''' setting SolM fires SolM_TextChanged. This handler has no dano check.
    ''' </summary>
    Private Sub Money_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    ''' <summary>
    ''' SolH becomes the Discount percentage of Total: Total 250 and Discount 4 give 10. Writing
    ''' SolH fires SolH_TextChanged, which recomputes SolNet.
    ''' </summary>
    Private Sub Discount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        SolH.Text = Math.Round((Val(Total.Text) * Val(Discount.Text) / 100), Users_Digits)
    End Sub

    ''' <summary>
    ''' Also handles SolOther. SolNet = Total − SolH + SolOther, plus MVAT when Audit is checked:
    ''' Total 250, SolH 10 and SolOther 5 give 245, or 280 with MVAT 35.
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If dano = False Then Exit Sub
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        End If
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub SolD_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        If dano = False Then Exit Sub
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' A new rate affects only the second sum, so only SumNumbers(2) runs.
    ''' </summary>
    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        Call SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Enter in any of these fields moves focus to the next control.
    ''' </summary>
    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, SMoney.KeyDown, Pay.KeyDown, NumOrder.KeyDown, TPay.KeyDown, Discount.KeyDown, SolH.KeyDown, SolOther.KeyDown, SolD.KeyDown, SalesMan.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    ''' <summary>
    ''' F4 asks for an invoice number and reloads the form with the Stock_F row whose NumInv matches
    ''' and whose NoInvE equals NoInv, which Fill_Card read from the current record. The entered
    ''' text stays in SFind, so it also becomes the F11 search text. An empty entry or no match
    ''' leaves the form unchanged.
    ''' </summary>
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            SFind = InputBox("Enter invoice no. ...", STitle, SFind)
            If SFind = "" Then Exit Sub
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = @NumInv And [NoInvE] = @NoInvE"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@NumInv", SFind)
                GSQLCmd.Parameters.AddWithValue("@NoInvE", NoInv)
                GDR = GSQLCmd.ExecuteReader
                GDR.Read()
                ' Only the first match is used; the reader is closed and the parameters cleared
                ' before Fill_Card runs its own query.
                If GDR.HasRows Then
                    NumRec = GDR("Number")
                    GDR.Close()
                    GSQLCmd.Parameters.Clear()
                    Call Fill_Card(True)
                Else
                    GDR.Close()
                    GSQLCmd.Parameters.Clear()
                End If
            ElseIf DatabaseType = DBType.Access Then
                ' OleDb binds these placeholders by position, so the parameters must be added in
                ' the order NumInv, then NoInvE.
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = @NumInv And [NoInvE] = @NoInvE"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@NumInv", SFind)
                AccessCmd.Parameters.AddWithValue("@NoInvE", NoInv)
                AccessDR = AccessCmd.ExecuteReader
                AccessDR.Read()

                If AccessDR.HasRows Then
                    NumRec = AccessDR("Number")
                    AccessDR.Close()
                    AccessCmd.Parameters.Clear()
                    Call Fill_Card(True)
                Else
                    AccessDR.Close()
                    AccessCmd.Parameters.Clear()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = @NumInv And NoInvE = @NoInvE"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@NumInv", SFind)
                MySQLCmd.Parameters.AddWithValue("@NoInvE", NoInv)
                MyDR = MySQLCmd.ExecuteReader
                MyDR.Read()

                If MyDR.HasRows Then
                    NumRec = MyDR("Number")
                    MyDR.Close()
                    MySQLCmd.Parameters.Clear()
                    Call Fill_Card(True)
                Else
                    MyDR.Close()
                    MySQLCmd.Parameters.Clear()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' F4, when Users_EmpChk(11) allows it, opens the account picker; tCode and tName are set to
    ''' the current code and name before ShowDialog.
    ''' </summary>
    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Msg As New FrmALE2
            tCode = SCode.Text
            tName = SName.Text
            i = Msg.ShowDialog(Me)
            ' OK or Yes accepts the choice. The account code is read from column 1 of the picker's
            ' current row. Writing SCode triggers the lookup.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                SCode.Text = Msg.DG.Item(1, Msg.DG.CurrentRow.Index).Value
            End If
            Msg.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Enter with a known account: if the customer is that same account (NCustomer = NumCode) and
    ''' CodeR is empty, a picker tagged CodeR puts the chosen customer code into CCode, and then
    ''' focus moves on. F4, or Enter with no account yet, opens the account picker for SCode
    ''' instead.
    ''' </summary>
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            If NCustomer = NumCode And CodeR = "" And Users_EmpChk(11) Then
                Dim Msg As New FrmALE2
                tCode = SCode.Text
                Msg.Tag = "CodeR"
                i = Msg.ShowDialog(Me)
                If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                    CCode.Text = Msg.DG.Item(1, Msg.DG.CurrentRow.Index).Value
                End If
            End If
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Enter And NumCode = 0) And Users_EmpChk(11) Then
            Dim Msg As New FrmALE2

            tCode = SCode.Text
            tName = SName.Text
            i = Msg.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                SCode.Text = Msg.DG.Item(1, Msg.DG.CurrentRow.Index).Value
            End If
        End If

    End Sub

    ''' <summary>
    ''' F4 picks a customer into CCode, which fires CCode_TextChanged to fill Customer and
    ''' NCustomer.
    ''' </summary>
    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Msg As New FrmALE2
            tCode = CCode.Text
            tName = Customer.Text
            i = Msg.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                CCode.Text = Msg.DG.Item(1, Msg.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works the same as CCode_KeyDown; the choice always goes into CCode, not Customer.
    ''' </summary>
    Private Sub Customer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim Msg As New FrmALE2
            tCode = CCode.Text
            tName = Customer.Text
            i = Msg.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                CCode.Text = Msg.DG.Item(1, Msg.DG.CurrentRow.Index).Value
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter on PayTime seeds DG row 0 with Users_Stock in column 0 and Users_Group in column 1,
    ''' wherever those cells are empty.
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
    ''' Commits the editor's text to the grid cell at LastCol, LastRow, then moves on. If CCell
    ''' returns -1, the edit moves to the next row at column CCell(DG, -1), and empty columns 0 and
    ''' 1 there take the values of the row just left (column 1 only when Users_Group is set);
    ''' otherwise the current cell moves to the column CCell returns.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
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
                ' Escape drops the edit without writing it, hides the editor and clears
                ' bDoNotEdit.
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                ' Up and Down commit the edit first, then send the arrow key to the grid so the
                ' selection moves one row.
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
    ''' ACombo1 uses the same Enter and Escape handling as Text1, with no Up or Down case.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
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
    ''' TDate uses the same Enter and Escape handling as Text1, with no Up or Down case.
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
