' Handles the delivery note form's events. Load reads the lookup lists and the record numbered
' T_NumRec, and the code and name boxes look up ACC_A accounts and fill each other. Once dano is
' True, amount and payment changes recompute SolH and SolNet and rerun SumNumbers. Function keys
' save (F10), start a new note (F9), search the grid for SFind (F11) and exit (F12), while F4
' opens the FrmALE2 picker or finds a note by number. The grid editors commit with PSetCellValue
' and move to the next cell that CCell gives.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Prompts only when the note can still be saved and Users_Check(3) is set; otherwise the form
    ''' closes at once.
    ''' </summary>
    Private Sub CmdExit_Click(sender As System.Object, e As System.EventArgs) Handles CmdExit.Click
        Dim k As Integer
        ' ¬—œ  √ﬂÌœ „‰ «·Œ—ÊÃ
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            ' Cancel stays on the form, Yes saves first, and No closes without saving.
            k = MsgBox(LMessage(17), MsgBoxStyle.YesNoCancel + MsgBoxStyle.Question, (STitle))
            If k = MsgBoxResult.Cancel Then
                Exit Sub                          ' ·„  —Ìœ «·Œ—ÊÃ
            End If
            ' Ok is set True before the optional save and tested after it, so the form closes only
            ' if Ok is still True. Choosing No leaves it True and closes without saving.
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If k = MsgBoxResult.Yes Then S_Save(False)
            Me.Cursor = Cursors.Default
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    Private Sub FrmSNE13_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim k As Integer
        ' Each shortcut works only while its button is enabled and acts by focusing the button and
        ' sending Enter, so the button's Click handler does the work.
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And Not SFind = "" Then
            k = DG.CurrentCell.ColumnIndex + 1
            For k1066 = DG.CurrentRow.Index To DG.RowCount - 1
                For k666 = k To DG.ColumnCount - 1
                    If DG.Columns(k666).Visible = True Then
                        ' InStr gives the match position, or 0 for none, and a nonzero position
                        ' makes Ok True.
                        Ok = InStr(DG.Rows(k1066).Cells(k666).FormattedValue, SFind)
                        If Not Ok = 0 Then
                            DG.CurrentCell = DG.Rows(k1066).Cells(k666)
                            DG.Focus()
                            Exit Sub
                        End If
                    End If
                Next
                k = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    ''' <summary>
    ''' Order matters here. dano goes False before anything fills the controls, and the currency,
    ''' payment, salesman and price lists load before Fill_Card sets their text. The grid is filled
    ''' and positioned after the card.
    ''' </summary>
    Private Sub FrmSNE13_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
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

    Private Sub Audit_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles Audit.CheckedChanged
        If dano = False Then Exit Sub
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' Looks up the account whose Code is SCode.Text among ACC_A rows with Mos = 1. A match fills
    ''' the name, discount, price list and payment type, and the salesman when KindR is not empty.
    ''' It then rewrites DG2 with forced default accounts and copies the code to CCode, which runs
    ''' the customer lookup. No match, or an empty code, clears the name, NumCode and CodeR.
    ''' </summary>
    Private Sub SCode_TextChanged(sender As Object, e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        If SCode.Text <> "" Then
            Dim DS As DataSet = New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlString(SCode.Text) & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables.Contains("ACC_A") AndAlso DS.Tables("ACC_A").Rows.Count > 0 Then
                CodeR = DS.Tables("ACC_A").Rows(0).Item("CodeR").ToString()
                NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString()
                ' Setting SName here starts no second lookup, because SName_TextChanged acts only
                ' while SCode is empty.
                SName.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString()
                Discount.Text = DS.Tables("ACC_A").Rows(0).Item("Discount").ToString()
                TSale.Text = DS.Tables("ACC_A").Rows(0).Item("TSaleE").ToString()
                TPay.Text = DS.Tables("ACC_A").Rows(0).Item("TPayE").ToString()
                If Not DS.Tables("ACC_A").Rows(0).Item("KindR").ToString() = "" Then SalesMan.Text = DS.Tables("ACC_A").Rows(0).Item("KindR").ToString()
                Call Ins_To_Flex2(True)
                CCode.Text = SCode.Text
            Else
                SName.Text = ""
                NumCode = 0
                CodeR = ""
            End If
            DS.Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CodeR = ""
        End If
    End Sub

    ''' <summary>
    ''' Looks up by name only while SCode is empty. A match sets SCode, which then runs the full
    ''' code lookup. When several accounts share a name, the first row returned is used.
    ''' </summary>
    Private Sub SName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        If Not SName.Text = "" And SCode.Text = "" Then
            Dim DS As DataSet = New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & SqlString(SName.Text) & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = DS.Tables("ACC_A").Rows(0).Item("Number").ToString()
                SCode.Text = DS.Tables("ACC_A").Rows(0).Item("Code").ToString()
            Else
                NumCode = 0
            End If
            DS.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Same lookup as for SCode, but it fills only the customer name and NCustomer.
    ''' </summary>
    Private Sub CCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        If CCode.Text <> "" Then
            Dim DS As DataSet = New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlString(CCode.Text) & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = DS.Tables("ACC_A").Rows(0).Item("Number").ToString()
                Customer.Text = DS.Tables("ACC_A").Rows(0).Item("Name").ToString()
            Else
                Customer.Text = ""
                NCustomer = 0
            End If
            DS.Clear()
        Else
            Customer.Text = ""
            NCustomer = 0
        End If
    End Sub

    ''' <summary>
    ''' Name lookup for the customer, used only while CCode is empty; setting CCode then runs
    ''' CCode_TextChanged.
    ''' </summary>
    Private Sub Customer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Customer.TextChanged
        On Error Resume Next
        If Not Customer.Text = "" And CCode.Text = "" Then
            Dim DS As DataSet = New DataSet
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & SqlString(Customer.Text) & "' And [Mos] = 1", "ACC_A", DS)
            If DS.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = DS.Tables("ACC_A").Rows(0).Item("Number").ToString()
                CCode.Text = DS.Tables("ACC_A").Rows(0).Item("Code").ToString()
            Else
                NCustomer = 0
            End If
            DS.Clear()
        End If
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        ' Cash, or a numeric payment account code, makes the paid amount SolD equal the net
        ' SolNet.
        If TPay.Text = "Cash" Or Not Val(TPay.Text) = 0 Then SolD.Text = SolNet.Text
        ' A bill choice sets PayTime to its day count, for example "Bill 45 Days" gives 45. Other
        ' choices leave PayTime unchanged.
        If TPay.Text = "Bill 28 Days" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "Bill 45 Days" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "Bill 60 Days" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "Bill 90 Days" Then
            PayTime.Text = 90
        End If
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    ''' <summary>
    ''' SMoney, LRMoney and LSolM are parallel lists, so the same index picks the chosen currency's
    ''' symbol and rate; their items must be in the same order. MSolM keeps the rate that was in
    ''' SolM before it is replaced.
    ''' </summary>
    Private Sub Money_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub Discount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        ' Discount is a percentage of Total: Total 1000 and Discount 5 give SolH 50, and that
        ' change then runs SolH_TextChanged.
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub

    ''' <summary>
    ''' Net = Total - SolH + SolOther, plus MVAT when Audit is checked. Total 1000, SolH 50,
    ''' SolOther 20 and MVAT 140 give 1110, or 970 when unchecked.
    ''' </summary>
    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If dano = False Then Exit Sub
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        End If
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub SolD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        If dano = False Then Exit Sub
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        ' A rate change reruns only the second SumNumbers pass.
        Call SumNumbers(2, False)
    End Sub

    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumOrder.KeyDown, SDate.KeyDown, TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, SMoney.KeyDown, Pay.KeyDown, TPay.KeyDown, Discount.KeyDown, SolH.KeyDown, SolOther.KeyDown, SolD.KeyDown, SalesMan.KeyDown
        ' Enter moves focus to the next control in tab order for each of these boxes.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            Exit Sub
        ElseIf e.KeyCode = Keys.F4 Then
            ' The entered text stays in SFind; it is offered again next time and is also what F11
            ' searches for.
            SFind = InputBox("Enter delivery note no. ...", STitle, SFind)
            If SFind = 0 Then Exit Sub
            ' Finds the note with this number among notes of type NoInv. On a match, NumRec
            ' switches to it and Fill_Card(True) reloads the card after the reader is closed,
            ' since Fill_Card runs its own queries. No match leaves the card as it is.
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = @NumInv And [NoInvE] = @NoInvE"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@NumInv", SFind)
                GSQLCmd.Parameters.AddWithValue("@NoInvE", NoInv)
                GDR = GSQLCmd.ExecuteReader
                GSQLCmd.Parameters.Clear()
                GDR.Read()
                If GDR.HasRows Then
                    NumRec = GDR!Number
                    GDR.Close()
                    Call Fill_Card(True)
                Else
                    GDR.Close()
                End If
            ElseIf DatabaseType = DBType.Access Then
                ' Access binds parameters by position, so NumInv must be added before NoInvE to
                ' match the query.
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = ? And [NoInvE] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@NumInv", SFind)
                AccessCmd.Parameters.AddWithValue("@NoInvE", NoInv)
                AccessDR = AccessCmd.ExecuteReader
                AccessCmd.Parameters.Clear()
                AccessDR.Read()
                If AccessDR.HasRows Then
                    NumRec = AccessDR!Number
                    AccessDR.Close()
                    Call Fill_Card(True)
                Else
                    AccessDR.Close()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = @NumInv And NoInvE = @NoInvE"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@NumInv", SFind)
                MySQLCmd.Parameters.AddWithValue("@NoInvE", NoInv)
                MyDR = MySQLCmd.ExecuteReader
                MySQLCmd.Parameters.Clear()
                MyDR.Read()
                If MyDR.HasRows Then
                    NumRec = MyDR!Number
                    MyDR.Close()
                    Call Fill_Card(True)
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
            Exit Sub
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim f As New FrmALE2
            tCode = SCode.Text
            tName = SName.Text
            i = f.ShowDialog(Me)
            ' DialogResult OK or Yes takes the code from column 1 of the picked row. Setting SCode
            ' then runs the account lookup.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = f.DG.Item(1, f.DG.CurrentRow.Index).Value
            f.Dispose()
        End If
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' Enter on a known account: if the customer is that same account and CodeR is empty, the
        ' picker opens with Tag "CodeR" and its choice goes to CCode. Focus then moves on.
        If e.KeyCode = Keys.Enter And Not NumCode = 0 Then
            If NCustomer = NumCode And CodeR = "" And Users_EmpChk(11) Then
                Dim f As New FrmALE2
                tCode = SCode.Text
                f.Tag = "CodeR"
                i = f.ShowDialog(Me)
                If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = f.DG.Item(1, f.DG.CurrentRow.Index).Value
                f.Dispose()
            End If
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or e.KeyCode = Keys.Enter And NumCode = 0) And Users_EmpChk(11) Then
            Dim f As New FrmALE2
            tCode = SCode.Text
            tName = SName.Text
            i = f.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = f.DG.Item(1, f.DG.CurrentRow.Index).Value
            f.Dispose()
        End If
    End Sub

    Private Sub CCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim f As New FrmALE2
            tCode = CCode.Text
            tName = Customer.Text
            i = f.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = f.DG.Item(1, f.DG.CurrentRow.Index).Value
            f.Dispose()
        End If
    End Sub

    Private Sub Customer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            Exit Sub
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim f As New FrmALE2
            tCode = CCode.Text
            tName = Customer.Text
            i = f.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = f.DG.Item(1, f.DG.CurrentRow.Index).Value
            f.Dispose()
        End If
    End Sub

    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            ' Leaving PayTime seeds the first grid row's store and group columns with Users_Stock
            ' and Users_Group when they are blank.
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Writes the editor's value into the cell it was opened on, (LastCol, LastRow).
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                ' CCell gives the next column to edit, or -1 after the last one. On -1 the cursor
                ' moves to the next row at the column CCell gives for -1. That row takes the store
                ' and group of the row above where blank, the group only if Users_Group is set.
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Not Users_Group = "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape hides the editor without writing its value back.
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                ' Up and Down commit the value first, then send the arrow key to DG to move the
                ' cursor.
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
    ''' Same commit-and-advance flow as Text1_KeyDown, for the combo editor; arrow keys are left to
    ''' the combo itself.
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
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Not Users_Group = "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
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
    ''' Doubles single quotes for use inside a quoted SQL literal; for MySQL it also doubles
    ''' backslashes, which MySQL treats as escapes. Example: a'b\c becomes a''b\c, or a''b\\c for
    ''' MySQL.
    ''' </summary>
    Private Function SqlString(ByVal s As String) As String
        If DatabaseType = DBType.MySQL Then Return s.Replace("\", "\\").Replace("'", "''")
        Return s.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Same commit-and-advance flow as Text1_KeyDown, for the date editor.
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
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Not Users_Group = "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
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
