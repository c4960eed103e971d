' Handles the form's close, function-key shortcuts and field events: account lookups in ACC_A,
' total recalculation, and the in-place editors over DG. Changing SCode or CCode fills the paired
' name field and NumCode/CodeR or NCustomer from the first Mos = 1 match. Typing a name while its
' code field is empty writes the code back, which fires the code handler in turn. Handlers that
' recalculate check dano first and do nothing while it is false; Load sets it false before filling
' the card. The F4 pickers pass the current code and name to FrmALA2 through the shared tCode and
' tName, and read column 1 of its current row on OK or Yes.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The prompt appears only when CmdSave is enabled and Users_Check(3) is true. Cancel keeps the
    ''' form open and No closes without saving. Yes runs S_Save(False) and closes only if Ok is
    ''' still true afterwards, so a save that leaves Ok false keeps the form open.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Msg As Integer
        If CmdSave.Enabled And Users_Check(3) Then
            Msg = MsgBox(LMessage(17), vbQuestion Or vbYesNoCancel, STitle)
            If Msg = vbCancel Then Exit Sub
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If Msg = vbYes Then S_Save(False)
            Me.Cursor = Cursors.Default
            If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' F10, F9 and F12 press CmdSave, CmdNew and CmdExit by focusing the button and sending Enter;
    ''' F10 and F9 act only when their button is enabled. F11 repeats the search for the last SFind,
    ''' and only when SFind is non-empty.
    ''' </summary>
    Private Sub FrmSNA13_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Dim ColSt As Integer
        Dim RowSt As Integer
        Dim ColEn As Integer
        Dim RowEn As Integer
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' The scan starts one column past the current cell, so repeating F11 moves beyond the
            ' match already found. At column 3 the scan begins at column 4 of the current row.
            ColSt = DG.CurrentCell.ColumnIndex + 1
            For RowSt = DG.CurrentRow.Index To DG.RowCount - 1
                For ColEn = ColSt To DG.ColumnCount - 1
                    ' Hidden columns are skipped because DataGridView does not allow a hidden cell
                    ' to become the current cell.
                    If DG.Columns(ColEn).Visible = False Then
                    Else
                        ' InStr returns the 1-based position of SFind in the displayed text, or 0
                        ' when absent, so the test below passes only on a match.
                        Ok = InStr(CStr(DG.Rows(RowSt).Cells(ColEn).FormattedValue), SFind)
                        If Ok Then
                            DG.CurrentCell = DG.Rows(RowSt).Cells(ColEn)
                            DG.Focus()
                            Exit Sub
                        End If
                    End If
                Next
                ' Rows after the first are scanned from column 0. The scan does not wrap, so with
                ' no match before the last row the current cell stays where it was.
                ColSt = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    ''' <summary>
    ''' dano is false while the lists are filled and the card is loaded, so change events raised by
    ''' those fills skip SumNumbers. NumRec is taken from the shared T_NumRec before Fill_Card.
    ''' FillDataSetAndView needs NumRec to select the matching entry in Id_Number, and ShowPosition
    ''' reads that selection, so the last three calls must stay in this order.
    ''' </summary>
    Private Sub FrmSNA13_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        dano = False
        Auto_Size()
        SFind = ""
        NumRec = T_NumRec
        Read_Money(SMoney, LRMoney, LSolM)
        Add_TPay(TPay)
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_TSale(TSale)
        Call Fill_Card(True)
        Call FillDataSetAndView()
        Call ShowPosition()
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        If dano = False Then Exit Sub
        ' SumNumbers(1) then SumNumbers(2) is the recalculation pair used by every total-changing
        ' handler here; SolM_TextChanged runs only pass 2.
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub SCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        Dim MDataSet As New DataSet
        If SCode.Text <> "" Then
            ' Single quotes are doubled so the code can sit inside the SQL literal, and only rows
            ' with Mos = 1 match.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", MDataSet)
            If MDataSet.Tables.Contains("ACC_A") AndAlso MDataSet.Tables("ACC_A").Rows.Count > 0 Then
                CodeR = MDataSet.Tables("ACC_A").Rows(0)("CodeR").ToString
                NumCode = MDataSet.Tables("ACC_A").Rows(0)("Number").ToString
                SName.Text = MDataSet.Tables("ACC_A").Rows(0)("Name").ToString
                Discount.Text = MDataSet.Tables("ACC_A").Rows(0)("Discount").ToString
                TSale.Text = MDataSet.Tables("ACC_A").Rows(0)("TSale").ToString
                TPay.Text = MDataSet.Tables("ACC_A").Rows(0)("TPay").ToString
                ' An empty KindR keeps whatever SalesMan already shows instead of blanking it.
                If MDataSet.Tables("ACC_A").Rows(0)("KindR").ToString <> "" Then
                    SalesMan.Text = MDataSet.Tables("ACC_A").Rows(0)("KindR").ToString
                End If
                ' SCode is copied into CCode after the account fields are set, which fires
                ' CCode_TextChanged and looks up the same code as the customer. Setting SName
                ' above also fires SName_TextChanged, but that handler does nothing while SCode is
                ' non-empty.
                Ins_To_Flex2(True)
                CCode.Text = SCode.Text
            Else
                ' A code with no match clears the name and resets NumCode to 0. Label11_MouseDown
                ' and SName_KeyDown read NumCode = 0 as "no account".
                SName.Text = ""
                NumCode = 0
                CodeR = ""
            End If
            MDataSet.Clear()
        Else
            SName.Text = ""
            NumCode = 0
            CodeR = ""
        End If
    End Sub

    Private Sub SName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        Dim MDataSet As New DataSet
        ' This is the reverse lookup. Only while SCode is empty, a name equal to a stored Mos = 1
        ' name writes its code into SCode, and SCode_TextChanged then fills the remaining fields.
        If SName.Text <> "" And SCode.Text = "" Then
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", MDataSet)
            If MDataSet.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = CInt(MDataSet.Tables("ACC_A").Rows(0)("Number").ToString)
                SCode.Text = MDataSet.Tables("ACC_A").Rows(0)("Code").ToString
            Else
                NumCode = 0
            End If
            MDataSet.Clear()
        End If
    End Sub

    Private Sub CCode_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CCode.TextChanged
        On Error Resume Next
        Dim MDataSet As New DataSet
        ' This is the customer-side lookup. It fills Customer and NCustomer from the first Mos = 1
        ' match or clears both; NCustomer = 0 stops Label9_MouseDown from showing its menu.
        If CCode.Text <> "" Then
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CCode.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", MDataSet)
            If MDataSet.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = CInt(MDataSet.Tables("ACC_A").Rows(0)("Number").ToString)
                Customer.Text = MDataSet.Tables("ACC_A").Rows(0)("Name").ToString
            Else
                Customer.Text = ""
                NCustomer = 0
            End If
            MDataSet.Clear()
        Else
            Customer.Text = ""
            NCustomer = 0
        End If
    End Sub

    Private Sub Customer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Customer.TextChanged
        On Error Resume Next
        Dim MDataSet As New DataSet
        ' Only while CCode is empty, an exact name match writes its code into CCode, which fires
        ' CCode_TextChanged.
        If Customer.Text <> "" And CCode.Text = "" Then
            Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(Customer.Text, "'", "''") & "' And [Mos] = 1", "ACC_A", MDataSet)
            If MDataSet.Tables("ACC_A").Rows.Count > 0 Then
                NCustomer = CInt(MDataSet.Tables("ACC_A").Rows(0)("Number").ToString)
                CCode.Text = MDataSet.Tables("ACC_A").Rows(0)("Code").ToString
            Else
                NCustomer = 0
            End If
            MDataSet.Clear()
        End If
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        If dano = False Then Exit Sub
        ' SolD takes SolNet when TPay shows the first listed text, or any text that Val reads as
        ' nonzero. Val stops at the first non-numeric character, so text beginning "30" gives 30
        ' while the invoice-term texts give 0.
        If TPay.Text = "نقدي" Or Val(TPay.Text) <> 0 Then SolD.Text = SolNet.Text
        ' A text containing 28, 45, 60 or 90 sets PayTime to that number; any other text leaves
        ' PayTime unchanged.
        If TPay.Text = "الفاتورة 28 يوم" Then PayTime.Text = 28 Else If TPay.Text = "الفاتورة 45 يوم" Then PayTime.Text = 45 Else If TPay.Text = "الفاتورة 60 يوم" Then PayTime.Text = 60 Else If TPay.Text = "الفاتورة 90 يوم" Then PayTime.Text = 90
        Call SumNumbers(1, False)
        Call SumNumbers(2, False)
    End Sub

    Private Sub Money_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        ' MSolM keeps the SolM value from before the change. LRMoney and LSolM are parallel lists
        ' indexed like SMoney, so one index yields the matching RMoney text and SolM value.
        ' Writing SolM.Text then fires SolM_TextChanged.
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub Discount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        If dano = False Then Exit Sub
        ' Discount is a percentage of Total, rounded to Users_Digits places: Total 250 and
        ' Discount 4 give SolH 10. Writing SolH fires SolH_TextChanged, which recomputes SolNet.
        SolH.Text = Math.Round((Val(Total.Text) * Val(Discount.Text)) / 100, Users_Digits)
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolH.TextChanged, SolOther.TextChanged
        If dano = False Then Exit Sub
        ' Net = Total − SolH + SolOther, plus MVAT when Audit is checked. Total 250, SolH 10,
        ' SolOther 5 and MVAT 35 give 245 unchecked and 280 checked. Val reads blank text as 0.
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

    Private Sub SolM_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SolM.TextChanged
        If dano = False Then Exit Sub
        Call SumNumbers(2, False)
    End Sub

    Private Sub NumOrder_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, SMoney.KeyDown, NumOrder.KeyDown, TPay.KeyDown, Discount.KeyDown, SolH.KeyDown, SolOther.KeyDown, SolD.KeyDown, SalesMan.KeyDown, Pay.KeyDown
        ' Enter behaves like Tab in these plain fields, moving focus to the next control.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        ' F4 asks for a number and reloads, through Fill_Card, the Stock_F record whose NumInv
        ' matches within the current NoInv. No match leaves the loaded record in place. The same
        ' query runs on whichever of the three providers DatabaseType selects.
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            SFind = InputBox("... أدخل رقم المذكرة", STitle, SFind)
            ' An answer equal to 0 ends the handler without searching.
            If SFind = 0 Then Exit Sub
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = '" & Replace(SFind, "'", "''") & "' And [NoInv] = '" & NoInv & "'"
                GDR = GSQLCmd.ExecuteReader
                ' Only the first matching row is read; HasRows tells whether any row exists at
                ' all.
                GDR.Read()
                If GDR.HasRows Then
                    NumRec = GDR.Item("Number")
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
                    NumRec = AccessDR.Item("Number")
                    AccessDR.Close()
                    Call Fill_Card(True)
                Else
                    AccessDR.Close()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                ' MySQL treats a backslash as an escape inside string literals, so backslashes are
                ' doubled before quotes are.
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = '" & Replace(Replace(SFind, "\", "\\"), "'", "''") & "' And NoInv = '" & NoInv & "'"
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

    Private Sub SCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim TFrm As New FrmALA2
            tCode = SCode.Text
            tName = SName.Text
            i = TFrm.ShowDialog(Me)
            ' OK or Yes takes the code from column 1 of the picker's current row. Any other result
            ' leaves the field unchanged.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = TFrm.DG.Item(1, TFrm.DG.CurrentRow.Index).Value
            ' The picker is disposed only after its DG value has been read.
            TFrm.Dispose()
        End If
    End Sub

    Private Sub SName_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' Enter on a known account (NumCode not 0) whose number equals NCustomer and whose CodeR
        ' is empty opens the picker tagged "CodeR", and the choice goes into CCode; focus then
        ' moves on. With NumCode 0, Enter acts like F4 and opens the plain picker for SCode.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            If NCustomer = NumCode And CodeR = "" And Users_EmpChk(11) Then
                Dim TFrm As New FrmALA2
                tCode = SCode.Text
                TFrm.Tag = "CodeR"
                i = TFrm.ShowDialog(Me)
                If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = TFrm.DG.Item(1, TFrm.DG.CurrentRow.Index).Value
                TFrm.Dispose()
            End If
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_EmpChk(11) Then
            Dim TFrm As New FrmALA2
            tCode = SCode.Text
            tName = SName.Text
            i = TFrm.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then SCode.Text = TFrm.DG.Item(1, TFrm.DG.CurrentRow.Index).Value
            TFrm.Dispose()
        End If
    End Sub

    Private Sub CCode_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles CCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim TFrm As New FrmALA2
            tCode = CCode.Text
            tName = Customer.Text
            i = TFrm.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = TFrm.DG.Item(1, TFrm.DG.CurrentRow.Index).Value
            TFrm.Dispose()
        End If
    End Sub

    Private Sub Customer_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Customer.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_EmpChk(11) Then
            Dim TFrm As New FrmALA2
            tCode = CCode.Text
            tName = Customer.Text
            i = TFrm.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then CCode.Text = TFrm.DG.Item(1, TFrm.DG.CurrentRow.Index).Value
            TFrm.Dispose()
        End If
    End Sub

    Private Sub PayTime_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        ' Leaving PayTime with Enter seeds DG's first row: an empty column 0 gets Users_Stock and
        ' an empty column 1 gets Users_Group.
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If
    End Sub

    ''' <summary>
    ''' Text1, ACombo1 and TDate edit DG's cell at LastCol, LastRow, and PSetCellValue writes their
    ''' value back. Enter then moves to the column CCell returns. When CCell returns -1, the cursor
    ''' goes to column CCell(DG, -1) of the next row.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' Columns 0 and 1 are read before moving, because CurrentRow refers to the new
                    ' row afterwards. Empty cells there inherit these values; column 1 does so
                    ' only when Users_Group is set.
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape hides the editor without writing back. With bDoNotEdit false,
                ' DG_CellClick will not write the value later either.
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case Keys.Up
                ' The value is written back first, then the arrow key is forwarded to DG so the
                ' row change happens there.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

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
            ' Only Enter and Escape are handled, so Up and Down stay with the combo box itself.
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
        End Select
    End Sub

    Private Sub TDate_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Same Enter handling as Text1_KeyDown: write back, then step to the next column
                ' or the next row.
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
            ' Escape drops the date edit without writing it back.
            Case Keys.Escape
                bDoNotEdit = False
                TDate.Visible = False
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

End Class
