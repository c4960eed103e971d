' Handles the form-level and header-field events of an entry form whose records live in Stock_F
' and whose lines sit in DG. Loading clears dano, reads the lookup lists and the record numbered
' T_NumRec, and then builds the navigation list. While dano is False, the money handlers stay
' idle. The SCode/SName and CCode/Customer pairs look each other up in ACC_A, so setting one box
' fires its partner's TextChanged handler. Discount, SolOther, MVAT and payment fields feed SolNet
' and then SumNumbers. The editors Text1, ACombo1 and TDate write back into DG and step to the
' next cell.
Imports SALES.FrmALE2
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks about saving only when CmdSave is enabled and Users_Check(3) is True; otherwise the
    ''' form closes at once. Cancel keeps the form open. Ok is set True first so that No closes the
    ''' form, while after Yes the form closes only if Ok is still True once S_Save(False) returns.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Msg_return As Integer
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            Msg_return = MsgBox(LMessage(17), MsgBoxStyle.DefaultButton1 Or MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, STitle)
            If Msg_return = vbCancel Then
                Exit Sub
            End If
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If Msg_return = vbYes Then
                S_Save(False)
            End If
            Me.Cursor = Cursors.Default
            If Ok = True Then
                Me.Close()
            End If
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' F10 and F9 press CmdSave or CmdNew, and only while that button is enabled: they focus it and
    ''' send Enter. F12 does the same for CmdExit with no enabled check. F11 repeats the search for
    ''' SFind, the text last entered through F4 on NumInv.
    ''' </summary>
    Private Sub FrmSNE15_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim j As Integer, k As Integer
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' The search starts one column right of the current cell in the current row. After
            ' that row, j is reset to 0, so later rows are scanned from their first column. Hidden
            ' columns are skipped. It stops at the last row without wrapping to the top, and when
            ' nothing matches, the current cell stays where it was.
            j = DG.CurrentCell.ColumnIndex + 1
            For k = DG.CurrentRow.Index To DG.RowCount - 1
                For j = j To DG.ColumnCount - 1
                    If DG.Columns.Item(j).Visible = False Then
                        Continue For
                    End If
                    ' InStr gives the 1-based position of SFind in the cell's displayed text, or
                    ' 0; storing it in Ok turns any nonzero position into True.
                    Ok = InStr(DG.Rows(k).Cells(j).FormattedValue, SFind)
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(k).Cells(j)
                        DG.Rows(k).Cells(j).Selected = True
                        DG.Focus()
                        Exit Sub
                    End If
                Next j
                j = 0
            Next k
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    'Load Data
    Private Sub FrmSNE15_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' dano is cleared before any control is filled, so the TextChanged, SelectedIndexChanged
        ' and CheckedChanged handlers below return at once instead of calling SumNumbers on
        ' half-loaded values. NumRec is taken from T_NumRec before FillDataSetAndView reads it.
        ' ShowPosition runs last because it reads the Id_Number list that FillDataSetAndView
        ' builds.
        dano = False
        Auto_Size()
        SFind = ""
        NumRec = T_NumRec
        Read_Money(SMoney, LRMoney, LSolM)
        Add_TPay(TPay)
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_TSale(TSale)
        Fill_Card(True)
        FillDataSetAndView()
        ShowPosition()
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        ' Audit decides whether MVAT is counted in SolNet (see SolH_TextChanged); here both
        ' SumNumbers passes are rerun.
        If dano = False Then Exit Sub
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        ' With On Error Resume Next, a run-time error in the lookup is skipped and execution
        ' continues at the next line.
        On Error Resume Next
        If SCode.Text <> "" Then
            Dim MyTable As New DataSet
            ' Single quotes are doubled so the typed code stays inside the SQL string literal.
            ' Only ACC_A rows with Mos = 1 are matched, and only the first row found is used.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", MyTable)
            If MyTable.Tables("ACC_A").Rows.Count > 0 Then
                CodeR = MyTable.Tables("ACC_A").Rows(0)("CodeR").ToString
                NumCode = MyTable.Tables("ACC_A").Rows(0)("Number").ToString
                SName.Text = MyTable.Tables("ACC_A").Rows(0)("Name").ToString
                Discount.Text = MyTable.Tables("ACC_A").Rows(0)("Discount").ToString
                TSale.Text = MyTable.Tables("ACC_A").Rows(0)("TSaleE").ToString
                TPay.Text = MyTable.Tables("ACC_A").Rows(0)("TPayE").ToString
                ' SalesMan is overwritten only when the account has a nonblank KindR, so a blank
                ' KindR keeps the salesman already chosen.
                If MyTable.Tables("ACC_A").Rows(0)("KindR").ToString <> "" Then
                    SalesMan.Text = MyTable.Tables("ACC_A").Rows(0)("KindR").ToString
                End If
                Ins_To_Flex2(True)
                ' Copying the code into CCode fires CCode_TextChanged, which fills Customer and
                ' NCustomer from the same account, so by default the customer is the account
                ' itself. Setting SName above does not loop back, because SName_TextChanged only
                ' searches while SCode is empty.
                CCode.Text = SCode.Text
            Else
                ' An unknown code clears the name and the remembered NumCode and CodeR, but leaves
                ' Discount, TSale, TPay and CCode as they were.
                SName.Text = ""
                NumCode = 0
                CodeR = ""
            End If
            MyTable.Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CodeR = ""
        End If
    End Sub

    Private Sub SName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        ' Reverse lookup: a name typed while SCode is empty is matched exactly against ACC_A. On a
        ' hit, writing SCode fires SCode_TextChanged, which fills the rest of the header. Once
        ' SCode holds text, edits to the name no longer search.
        If (SName.Text <> "") And (SCode.Text = "") Then
            Dim MyTable As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", MyTable)
            If MyTable.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = CInt(MyTable.Tables("ACC_A").Rows(0)("Number").ToString)
                SCode.Text = MyTable.Tables("ACC_A").Rows(0)("Code").ToString
            Else
                NumCode = 0
            End If
            MyTable.Clear()
        End If
    End Sub

    Private Sub CCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        ' Mirrors SCode_TextChanged for the CCode/Customer pair, but only sets Customer and
        ' NCustomer; the discount and payment fields are not touched.
        If CCode.Text <> "" Then
            Dim MyTable As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", MyTable)
            If MyTable.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = CInt(MyTable.Tables("ACC_A").Rows(0)("Number").ToString)
                Customer.Text = MyTable.Tables("ACC_A").Rows(0)("Name").ToString
            Else
                Customer.Text = ""
                NCustomer = 0
            End If
            MyTable.Clear()
        Else
            Customer.Text = ""
            NCustomer = 0
        End If
    End Sub

    Private Sub Customer_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Customer.TextChanged
        On Error Resume Next
        ' Same reverse lookup as SName_TextChanged; writing CCode lets CCode_TextChanged complete
        ' the pair.
        If (Customer.Text <> "") And (CCode.Text = "") Then
            Dim MyTable As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(Customer.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", MyTable)
            If MyTable.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = CInt(MyTable.Tables("ACC_A").Rows(0)("Number").ToString)
                CCode.Text = MyTable.Tables("ACC_A").Rows(0)("Code").ToString
            Else
                NCustomer = 0
            End If
            MyTable.Clear()
        End If
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        ' "Cash", or any text whose leading number is nonzero, copies SolNet into SolD. The four
        ' bill terms set PayTime to their day count, so "Bill 60 Days" gives 60; any other choice
        ' leaves PayTime unchanged.
        If TPay.Text = "Cash" Or Val(TPay.Text) <> 0 Then
            SolD.Text = SolNet.Text
        End If
        If TPay.Text = "Bill 28 Days" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "Bill 45 Days" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "Bill 60 Days" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "Bill 90 Days" Then
            PayTime.Text = 90
        End If
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    Private Sub Money_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged

        ' MSolM keeps the SolM value shown before the change, so it is read before SolM is
        ' overwritten. LRMoney and LSolM are moved to the same index as SMoney, which relies on
        ' all three lists holding their entries in the same order. Setting SolM then fires
        ' SolM_TextChanged.
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub Discount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        ' SolH is that percentage of Total, rounded to Users_Digits places; for Total 250 and
        ' Discount 10 it becomes 25. Writing SolH fires SolH_TextChanged, which updates SolNet.
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If dano = False Then Exit Sub
        ' SolNet is Total less SolH plus SolOther, with MVAT added when Audit is checked. For
        ' example, Total 250, SolH 25 and SolOther 5 give 230, or 265 with MVAT 35. The same
        ' handler serves edits to SolOther.
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text) + Val(SolOther.Text), Users_Digits)
        End If
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    Private Sub SolD_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolD.TextChanged
        If dano = False Then Exit Sub
        SumNumbers(1, False)
        SumNumbers(2, False)
    End Sub

    Private Sub SolM_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        ' A change to SolM alone reruns only the second SumNumbers pass.
        SumNumbers(2, False)
    End Sub

    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, SMoney.KeyDown, NumOrder.KeyDown, Discount.KeyDown, SolH.KeyDown, SolD.KeyDown, SolM.KeyDown, Pay.KeyDown, RMoney.KeyDown, TPay.KeyDown, SolOther.KeyDown, TSale.KeyDown, SalesMan.KeyDown
        ' Enter on these fields acts as Tab, moving focus to the next control.
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            ' The number entered is kept in SFind, which F11 in the form's KeyDown also searches
            ' for in DG.
            SFind = InputBox("Enter return list no. ...", STitle, SFind)
            ' SFind is a string compared with an empty string.
            If SFind <> "" Then
                ' The same lookup is written once per DatabaseType: a Stock_F row with this NumInv
                ' and the current NoInv in NoInvE. Only the first row read is used; its Number
                ' becomes NumRec, and Fill_Card(True) reloads the form. The reader is closed on
                ' both branches so the shared command can run again. With no match, nothing
                ' changes.
                If DatabaseType = DBType.SqlServer Then
                    GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInvE] = '" & Replace(NoInv, "'", "''") & "'"
                    GDR = GSQLCmd.ExecuteReader
                    GDR.Read()
                    If GDR.HasRows Then
                        NumRec = GDR("Number")
                        GDR.Close()
                        Fill_Card(True)
                    Else
                        GDR.Close()
                    End If
                ElseIf DatabaseType = DBType.Access Then
                    AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInvE] = '" & Replace(NoInv, "'", "''") & "'"
                    AccessDR = AccessCmd.ExecuteReader
                    AccessDR.Read()
                    If AccessDR.HasRows Then
                        NumRec = AccessDR("Number")
                        AccessDR.Close()
                        Fill_Card(True)
                    Else
                        AccessDR.Close()
                    End If
                ElseIf DatabaseType = DBType.MySQL Then
                    ' MySQL literals are escaped with MySqlHelper.EscapeString rather than by
                    ' doubling quotes.
                    MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = '" & MySqlHelper.EscapeString(SFind) & "' And NoInvE = '" & MySqlHelper.EscapeString(NoInv) & "'"
                    MyDR = MySQLCmd.ExecuteReader
                    MyDR.Read()
                    If MyDR.HasRows Then
                        NumRec = MyDR("Number")
                        MyDR.Close()
                        Fill_Card(True)
                    Else
                        MyDR.Close()
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim DB_List As New FrmALE2
            tCode = SCode.Text
            tName = SName.Text
            i = DB_List.ShowDialog(Me)
            If i = vbOK Or i = vbYes Then
                SCode.Text = DB_List.DG.Item(1, DB_List.DG.CurrentRow.Index).Value
            End If
            DB_List.Dispose()
        End If
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' Enter on a known account (NumCode not 0) whose customer is still the account itself and
        ' whose CodeR is blank opens the list tagged "CodeR", so a separate customer can be picked
        ' into CCode; focus then moves on. Enter on an unknown name, or F4, opens the ordinary
        ' account list instead.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            If NCustomer = NumCode And CodeR = "" And Users_EmpChk(11) = True Then
                Dim DB_List As New FrmALE2
                tCode = SCode.Text
                DB_List.Tag = "CodeR"
                i = DB_List.ShowDialog(Me)
                If i = vbOK Or i = vbYes Then
                    CCode.Text = DB_List.DG.Item(1, DB_List.DG.CurrentRow.Index).Value
                End If
                DB_List.Dispose()
            End If
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_EmpChk(11) = True Then
            Dim DB_List As New FrmALE2
            tCode = SCode.Text
            tName = SName.Text
            i = DB_List.ShowDialog(Me)
            If i = vbOK Or i = vbYes Then
                SCode.Text = DB_List.DG.Item(1, DB_List.DG.CurrentRow.Index).Value
            End If
            DB_List.Dispose()
        End If
    End Sub

    Private Sub CCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim DB_List As New FrmALE2
            tCode = CCode.Text
            tName = Customer.Text
            i = DB_List.ShowDialog(Me)
            If i = vbOK Or i = vbYes Then
                CCode.Text = DB_List.DG.Item(1, DB_List.DG.CurrentRow.Index).Value
            End If
            DB_List.Dispose()
        End If
    End Sub

    Private Sub Customer_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) = True Then
            Dim DB_List As New FrmALE2
            tCode = CCode.Text
            tName = Customer.Text
            i = DB_List.ShowDialog(Me)
            If i = vbOK Or i = vbYes Then
                CCode.Text = DB_List.DG.Item(1, DB_List.DG.CurrentRow.Index).Value
            End If
            DB_List.Dispose()
        End If
    End Sub

    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            ' After leaving PayTime, row 0 of DG gets Users_Stock in column 0 and Users_Group in
            ' column 1 wherever those cells are blank.
            SendKeys.Send("{TAB}")
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If
    End Sub

    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode

            Case Keys.Enter
                ' Enter writes the edited value back to the cell at LastCol/LastRow and moves on.
                ' When CCell returns -1 for the current column, the cursor goes to the CCell(DG,
                ' -1) column of the next row. That row inherits columns 0 and 1 from the row just
                ' left if they are blank, column 1 only when Users_Group is set. Otherwise the
                ' cursor moves to column i in the same row.
                PSetCellValue(LastCol, LastRow)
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
                ' Escape hides the editor and clears bDoNotEdit without calling PSetCellValue, so
                ' the editor's text is not written back.
                bDoNotEdit = False
                Text1.Visible = 0
                DG.Focus()
            Case Keys.Up
                ' Up and Down commit the value first and then send the arrow key to DG so the row
                ' changes there.
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")

            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")

        End Select
    End Sub

    ''' <summary>
    ''' ACombo1 uses the same Enter and Escape handling as Text1; it has no Up or Down case, so
    ''' arrow keys are left to the control itself.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode

            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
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
                ACombo1.Visible = 0
                DG.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling, applied to TDate.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode

            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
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
                TDate.Visible = 0
                DG.Focus()
        End Select
    End Sub


End Class
