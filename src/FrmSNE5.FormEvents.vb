' Event handlers for an order entry form with a header of account fields and a line grid DG. On
' load it reads the lookup lists, loads record NumRec and builds the grid. Account and customer
' boxes look each other up in ACC_A: a code fills the name, and a name typed while the code is
' empty fills the code. Setting that code then fires the code lookup. Key handlers turn function
' keys and Enter into button presses, searches, picker dialogs and grid moves. The shared flag
' dano gates every handler that recalculates totals, so they do nothing until SumNumbers ends by
' setting it True.
Partial Public Class FrmSNE5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When saving is still possible and Users_Check(3) holds, the user is asked before leaving.
    ''' Cancel keeps the form open and Yes saves first. Any other answer closes without saving. Ok
    ''' is set True beforehand, and the form closes only if Ok is still True once S_Save returns.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        If CmdSave.Enabled = True And Users_Check(3) Then
            Dim SAns As Integer
            SAns = MsgBox(LMessage(17), MsgBoxStyle.Question + MsgBoxStyle.AbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            If SAns = vbCancel Then
                Exit Sub
            Else
                Ok = True
                Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
                If SAns = vbYes Then Call S_Save(False)
                Me.Cursor = System.Windows.Forms.Cursors.Default
                If Ok = True Then Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmSNE5_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F10, F9 and F12 act as shortcuts by focusing the matching button and sending Enter to
        ' it. F11 repeats the last search held in SFind.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}") : Exit Sub
        End If
        If e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}") : Exit Sub
        End If
        If e.KeyCode = Keys.F11 And SFind <> "" Then
            Dim J As Integer, i As Integer
            ' The search starts one column to the right of the current cell and scans the rest of
            ' that row. It then scans each following row from column 0, because J is reset after
            ' every row, and skips hidden columns. For example, from row 2, column 4 of a 6-column
            ' grid it checks (2,5), then (3,0) to (3,5), and so on.
            J = DG.CurrentCell.ColumnIndex + 1
            For i = DG.CurrentRow.Index To DG.RowCount - 1
                For J = J To DG.ColumnCount - 1
                    If DG.Columns(J).Visible = False Then Continue For
                    ' InStr returns the 1-based position of the match, or 0 when there is none, so
                    ' CBool turns any hit into True.
                    Ok = CBool(InStr(DG.Rows(i).Cells(J).FormattedValue, SFind))
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(i).Cells(J) : DG.Focus() : Exit Sub
                    End If
                Next J
                J = 0
            Next i : Exit Sub
        End If
        If e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}") : Exit Sub
        End If

    End Sub

    Private Sub FrmSNE5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' dano stays False while loading, so the change handlers that test it skip recalculation
        ' while fields are being filled.
        dano = False
        Call Auto_Size()
        SFind = ""
        ' NumRec and NoInv are copied from T_NumRec and tNoInv. They choose the record Fill_Card
        ' loads and the NoInvE kind that lookups and the "Draft Order" checks compare against.
        NumRec = T_NumRec
        Call Read_Money(SMoney, LRMoney, LSolM)
        Call Add_TPay(TPay)
        NoInv = tNoInv
        Call Read_Text(SalesMan, "Stock_F", "SalesMan")

        ' The reference lists are read before Fill_Card loads the record. FillDataSetAndView and
        ' ShowPosition run last.
        Call Read_TSale(TSale)
        Call Fill_Card(True)
        Call FillDataSetAndView() : ShowPosition()
    End Sub


    Private Sub Audit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        ' A VAT-mode switch only recalculates after loading. SumNumbers reads Audit.Checked to
        ' decide whether VAT is added on top of the net.
        If dano = False Then Exit Sub

        Call SumNumbers()
    End Sub


    ''' <summary>
    ''' Looks up the entered code among ACC_A rows with Mos = 1, doubling any quote for the SQL
    ''' literal. On a hit it fills the name, discount, sale type, payment type and, if set, the
    ''' salesman from the first row, and keeps its Number and CodeR. An empty code or no match
    ''' clears the name, NumCode and CodeR.
    ''' </summary>
    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Dim ds As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ds)
            If ds.Tables.Contains("ACC_A") AndAlso ds.Tables("ACC_A").Rows.Count > 0 Then
                CodeR = ds.Tables("ACC_A").Rows(0).Item("CodeR").ToString
                NumCode = CInt(ds.Tables("ACC_A").Rows(0).Item("Number").ToString)
                SName.Text = ds.Tables("ACC_A").Rows(0).Item("Name").ToString
                Discount.Text = ds.Tables("ACC_A").Rows(0).Item("Discount").ToString
                TSale.Text = ds.Tables("ACC_A").Rows(0).Item("TSaleE").ToString
                TPay.Text = ds.Tables("ACC_A").Rows(0).Item("TPayE").ToString
                If ds.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then SalesMan.Text = ds.Tables("ACC_A").Rows(0).Item("KindR").ToString
                ' Copying the code into CCode fires CCode_TextChanged, so the customer defaults to
                ' the same account.
                CCode.Text = SCode.Text
            Else
                SName.Text = "" : NumCode = 0 : CodeR = ""
            End If
            ds.Clear()
        Else
            SName.Text = "" : NumCode = 0 : CodeR = ""
        End If

    End Sub

    ''' <summary>
    ''' Reverse lookup by exact name, which runs only while the code box is empty. Setting SCode
    ''' fires SCode_TextChanged, which fills everything else. The empty-code test also stops the
    ''' name written by that handler from starting another lookup.
    ''' </summary>
    Private Sub SName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        If SName.Text <> "" And SCode.Text = "" Then
            Dim ds As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ds)
            If ds.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = CInt(ds.Tables("ACC_A").Rows(0).Item("Number").ToString)
                SCode.Text = ds.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NumCode = 0
            End If
            ds.Clear()
        End If

    End Sub


    ''' <summary>
    ''' Same lookup as for SCode, but it fills only the customer name and NCustomer; discount and
    ''' payment fields are left alone.
    ''' </summary>
    Private Sub CCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        If CCode.Text <> "" Then
            Dim ds As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ds)
            If ds.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = CInt(ds.Tables("ACC_A").Rows(0).Item("Number").ToString)
                Customer.Text = ds.Tables("ACC_A").Rows(0).Item("Name").ToString
            Else
                Customer.Text = "" : NCustomer = 0
            End If
            ds.Clear()
        Else
            Customer.Text = "" : NCustomer = 0
        End If
    End Sub


    Private Sub Customer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Customer.TextChanged
        On Error Resume Next
        ' Mirror of SName_TextChanged for the customer pair: a name typed while CCode is empty
        ' fills CCode, and CCode's own handler completes the customer.
        If Customer.Text <> "" And CCode.Text = "" Then
            Dim ds As New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(Customer.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", ds)
            If ds.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = CInt(ds.Tables("ACC_A").Rows(0).Item("Number").ToString)
                CCode.Text = ds.Tables("ACC_A").Rows(0).Item("Code").ToString
            Else
                NCustomer = 0
            End If
            ds.Clear()
        End If
    End Sub


    Private Sub TPay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If Not dano Then Exit Sub

        ' Known bill terms set the payment period in days, so "Bill 45 Days" gives 45. Any other
        ' payment type leaves PayTime as it was, and totals are recomputed either way.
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
        ' The old SolM value is saved in MSolM before it changes; CmdCMoney_Click later uses it as
        ' the old rate. The rate list LSolM and the list LRMoney follow the chosen currency by
        ' index, which relies on all three lists being filled in the same order.
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub Discount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        ' Discount is a percentage of Total: Total 200 with Discount 5 gives SolH 10, rounded to
        ' Users_Digits places. Writing SolH fires its own handler.
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub


    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged
        If dano = False Then Exit Sub
        ' Without VAT mode the net is Total minus SolH. With it, the MVAT from the last totals run
        ' is added, so Total 200, MVAT 28 and SolH 10 give 218. SumNumbers then recomputes all of
        ' this.
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text), Users_Digits)
        End If
        Call SumNumbers()
    End Sub


    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, SMoney.KeyDown, Pay.KeyDown, TPay.KeyDown, Discount.KeyDown, SolH.KeyDown, SalesMan.KeyDown
        ' In these header fields Enter moves on to the next control by sending Tab.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub


    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        ' F4 asks for an order number and loads the Stock_F row that has that NumInv and the
        ' current NoInvE through Fill_Card. The same query is sent through whichever provider
        ' DatabaseType names. The entry is kept in SFind as the default for the next prompt.
        If e.KeyCode = Keys.F4 Then
            Dim SNo As String = InputBox("Enter order no. ...", STitle, SFind)
            If SNo = "" Then Exit Sub
            SFind = SNo
            ' An empty entry or one equal to 0 is ignored.
            If SFind = 0 Then Exit Sub
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInvE] = '" & NoInv & "'"
                GDR = GSQLCmd.ExecuteReader : GDR.Read()
                ' Only the first matching row is used. The reader is closed in both branches, and
                ' before Fill_Card runs, so the shared connection is free for its queries.
                If GDR.HasRows Then
                    NumRec = GDR.Item("Number")
                    GDR.Close()
                    Call Fill_Card(True)
                Else
                    GDR.Close()
                End If
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInvE] = '" & NoInv & "'"
                AccessDR = AccessCmd.ExecuteReader : AccessDR.Read()
                If AccessDR.HasRows Then
                    NumRec = AccessDR.Item("Number")
                    AccessDR.Close()
                    Call Fill_Card(True)
                Else
                    AccessDR.Close()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = '" & Replace(SFind, "'", "''") & "' And NoInvE = '" & NoInv & "'"
                MyDR = MySQLCmd.ExecuteReader : MyDR.Read()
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

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        ' F4, when Users_EmpChk(11) allows, opens FrmALE2 modally with tCode and tName seeded. On
        ' OK or Yes, column 1 of its selected row becomes the code, which fires the lookup.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim frmU As New FrmALE2
            tCode = SCode.Text : tName = SName.Text
            i = frmU.ShowDialog(Me)
            If i = DialogResult.OK Or i = DialogResult.Yes Then SCode.Text = frmU.DG.Item(1, frmU.DG.CurrentRow.Index).Value
            frmU.Dispose()
        End If

    End Sub


    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' Enter on a resolved account (NumCode not 0) moves on. First, if the customer is that
        ' same account and it has no CodeR, the picker opens with Tag "CodeR" so a code can be
        ' chosen into CCode.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            If NCustomer = NumCode And CodeR = "" And Users_EmpChk(11) Then
                Dim frmU As New FrmALE2
                tCode = SCode.Text : frmU.Tag = "CodeR"
                i = frmU.ShowDialog(Me)
                If i = DialogResult.OK Or i = DialogResult.Yes Then CCode.Text = frmU.DG.Item(1, frmU.DG.CurrentRow.Index).Value
                frmU.Dispose()
            End If
            SendKeys.Send("{TAB}") : Exit Sub
        End If

        ' F4, or Enter on a name that has not resolved to an account, opens the account picker
        ' with the current code and name.
        If (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_EmpChk(11) Then
            Dim frmU As New FrmALE2
            tCode = SCode.Text : tName = SName.Text
            i = frmU.ShowDialog(Me)
            If i = DialogResult.OK Or i = DialogResult.Yes Then SCode.Text = frmU.DG.Item(1, frmU.DG.CurrentRow.Index).Value
            frmU.Dispose()
        End If
    End Sub

    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        ' Both customer boxes open the same picker, seeded with the customer pair, and write the
        ' choice to CCode.
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim frmU As New FrmALE2
            tCode = CCode.Text : tName = Customer.Text
            i = frmU.ShowDialog(Me)
            If i = DialogResult.OK Or i = DialogResult.Yes Then CCode.Text = frmU.DG.Item(1, frmU.DG.CurrentRow.Index).Value
            frmU.Dispose()
        End If

    End Sub


    Private Sub Customer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}") : Exit Sub
        If e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim frmU As New FrmALE2
            tCode = CCode.Text : tName = Customer.Text
            i = frmU.ShowDialog(Me)
            If i = DialogResult.OK Or i = DialogResult.Yes Then CCode.Text = frmU.DG.Item(1, frmU.DG.CurrentRow.Index).Value
            frmU.Dispose()
        End If

    End Sub


    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        ' Enter leaves the header. An empty first grid row gets Users_Stock in column 0 and
        ' Users_Group in column 1 as defaults.
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If

    End Sub


    ''' <summary>
    ''' Key handling for the floating cell editor Text1. Escape drops the edit and hides the editor.
    ''' Enter commits to LastCol/LastRow through PSetCellValue and moves to the next cell CCell
    ''' returns. Up and Down commit and then move the grid selection.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                ' When CCell returns -1 there is no next cell in this row, so the move goes to the
                ' first cell CCell gives for the next row. Columns 0 and 1 are copied down if
                ' empty, and column 1 only when Users_Group is set.
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Up
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus() : SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus() : SendKeys.Send("{Down}")
        End Select

    End Sub


    ''' <summary>
    ''' Same commit-and-advance as Text1 for the combo editor. Up and Down are not handled here, so
    ''' they stay with the combo.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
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
        End Select

    End Sub


    ''' <summary>
    ''' Date editor version of the same logic. Escape hides TDate without calling PSetCellValue.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Escape
                bDoNotEdit = False
                TDate.Visible = False
                DG.Focus()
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
        End Select
    End Sub



End Class
