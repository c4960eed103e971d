' Handles the invoice form's keyboard shortcuts, startup and field changes, keeping the header
' amounts and the item grid in step. Load copies NumRec and NoInv from T_NumRec and tNoInv and
' fills the lists, then calls Fill_Card(True) before building the grid. Amount handlers
' recalculate the discount, net and totals only after dano becomes True, so filling fields in code
' does not trigger them. The account code and name boxes resolve each other from ACC_A, and the F4
' pickers feed that lookup. Text1, ACombo1 and TDate edit DG cells, commit through PSetCellValue
' and move the current cell on.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient

Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The save prompt appears only when CmdSave is enabled and Users_Check(3) is True; otherwise
    ''' the form closes at once.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Msg As Object
        If CmdSave.Enabled = True And Users_Check(3) = True Then
            ' OkCancel (1) plus AbortRetryIgnore (2) adds up to 3, the YesNoCancel style, so the
            ' result is 6 for Yes, 7 for No or 2 for Cancel. Cancel keeps the form open, Yes saves
            ' before closing, and No closes without saving.
            Msg = MsgBox(LMessage(17), MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel + MsgBoxStyle.AbortRetryIgnore, STitle)
            If Msg = 2 Then Exit Sub
            ' Ok is set True first so that No closes the form; after Yes, the form closes only if
            ' Ok is still True once S_Save returns.
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If Msg = 6 Then S_Save(False)
            Me.Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' F10 and F9 press Save and New by focusing the button and sending Enter, and only while that
    ''' button is enabled. F12 does the same with Exit, which then runs its save prompt.
    ''' </summary>
    Private Sub FrmSNA16_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        '-------------------------------
        If e.KeyCode = Keys.F10 And CmdSave.Enabled = True Then
            Me.CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F9 And CmdNew.Enabled = True Then
            Me.CmdNew.Focus()
            SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F11 And SFind <> "" Then
            ' F11 repeats the search for SFind in the grid, starting at the cell right of the
            ' current one and going row by row to the end without wrapping. For example, from row
            ' 2 column 3 it checks row 2 from column 4 onward, then row 3 from column 0.
            Dim j, n As Integer
            j = DG.CurrentCell.ColumnIndex + 1
            For n = DG.CurrentRow.Index To DG.RowCount - 1
                For j = j To DG.ColumnCount - 1
                    ' Hidden columns are skipped by jumping straight to the inner loop's Next.
                    If DG.Columns(j).Visible = False Then GoTo X
                    ' InStr gives the match position, and any non-zero position converts to True
                    ' in Ok, so the first visible cell containing SFind becomes current.
                    Ok = InStr(DG.Rows(n).Cells(j).FormattedValue, SFind)
                    If Ok = True Then
                        DG.CurrentCell = DG.Rows(n).Cells(j)
                        DG.Rows(n).Cells(j).Selected = True
                        DG.Focus()
                        Exit Sub
                    End If
X:              Next
                ' j restarts at 0 so every row after the starting one is searched from its first
                ' column.
                j = 0
            Next
        ElseIf e.KeyCode = Keys.F12 Then
            Me.CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub

    ''' <summary>
    ''' The values handed over in T_NumRec and tNoInv are copied before Fill_Card, which loads the
    ''' row for NumRec and puts NoInv in the title. The currency, payment type, salesman and sale
    ''' price lists are filled before Fill_Card assigns to them.
    ''' </summary>
    Private Sub FrmSNA16_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '--------------------------------------------------------------------------------
        dano = False
        Auto_Size()
        SFind = ""
        NumRec = T_NumRec
        Read_Money(SMoney, LRMoney, LSolM)
        Add_TPay(TPay)
        NoInv = tNoInv
        Read_Text(SalesMan, "Stock_F", "SalesMan")
        Read_TSale(TSale)

        Fill_Card(True)
        FillDataSetAndView()
        ShowPosition()
    End Sub

    Private Sub Audit_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Audit.CheckedChanged
        '--------------------------------------------------
        If dano = False Then Exit Sub
        ' Audit decides whether SolH_TextChanged adds MVAT to the net, so toggling it recalculates
        ' the totals; while loading, dano keeps this from running.
        SumNumbers()
    End Sub

    Private Sub SCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SCode.TextChanged
        On Error Resume Next
        ' An empty code clears the name and sets NumCode to 0. Otherwise the ACC_A row with this
        ' Code and Mos = 2 supplies NumCode, the name, the discount, TSale, and the customer text
        ' from Addr6. With no match the name is cleared and NumCode set to 0, but Discount, TSale
        ' and Customer keep their values.
        If SCode.Text <> "" Then
            Dim ADS As New DataSet
            ' Single quotes are doubled so a code such as A'1 becomes A''1 inside the SQL literal.
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Mos] = 2", "ACC_A", ADS)
            If ADS.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = ADS.Tables("ACC_A").Rows(0)("Number").ToString
                SName.Text = ADS.Tables("ACC_A").Rows(0)("Name").ToString
                Discount.Text = ADS.Tables("ACC_A").Rows(0)("Discount").ToString
                TSale.Text = ADS.Tables("ACC_A").Rows(0)("TSale").ToString
                Customer.Text = ADS.Tables("ACC_A").Rows(0)("Addr6").ToString
            Else
                SName.Text = ""
                NumCode = 0
            End If
            ADS.Clear()
        Else
            SName.Text = ""
            NumCode = 0
        End If
    End Sub

    Private Sub SName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SName.TextChanged
        On Error Resume Next
        ' Lookup by name runs only while the code box is empty. A match writes the code, which
        ' then runs SCode_TextChanged to fill the remaining account fields.
        If SName.Text <> "" And SCode.Text = "" Then
            Dim ADS As New DataSet
            Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] = '" & Replace(SName.Text, "'", "''") & "' And [Mos] = 2", "ACC_A", ADS)
            If ADS.Tables("ACC_A").Rows.Count > 0 Then
                NumCode = ADS.Tables("ACC_A").Rows(0)("Number").ToString
                SCode.Text = ADS.Tables("ACC_A").Rows(0)("Code").ToString
            Else
                NumCode = 0
            End If
            ADS.Clear()
        End If
    End Sub

    Private Sub TPay_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TPay.SelectedIndexChanged
        '------------------------------------------------------------------------------------
        If dano = False Then Exit Sub
        ' Each invoice term sets PayTime to its day count; for example, the 45-day term gives 45.
        ' Any other payment type leaves PayTime unchanged before the totals are recalculated.
        If TPay.Text = "الفاتورة 28 يوم" Then
            PayTime.Text = 28
        ElseIf TPay.Text = "الفاتورة 45 يوم" Then
            PayTime.Text = 45
        ElseIf TPay.Text = "الفاتورة 60 يوم" Then
            PayTime.Text = 60
        ElseIf TPay.Text = "الفاتورة 90 يوم" Then
            PayTime.Text = 90
        End If
        SumNumbers()
    End Sub

    Private Sub Money_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SMoney.SelectedIndexChanged
        '--------------------------------------------------------------------------------------
        MSolM = Val(SolM.Text)
        LRMoney.SelectedIndex = SMoney.SelectedIndex
        LSolM.SelectedIndex = SMoney.SelectedIndex
        SolM.Text = LSolM.Text
        RMoney.Text = LRMoney.Text
    End Sub

    Private Sub Discount_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Discount.TextChanged
        '----------------------------------------------------------------------------------
        If dano = False Then Exit Sub
        ' Discount is a percentage of Total, rounded to Users_Digits places. With Total 250 and
        ' Discount 10, SolH becomes 25, which in turn runs SolH_TextChanged.
        SolH.Text = Math.Round(Val(Total.Text) * Val(Discount.Text) / 100, Users_Digits)
    End Sub

    Private Sub SolH_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles SolH.TextChanged
        '---------------------------------------------------------------------------------
        If dano = False Then Exit Sub
        ' Net is Total minus SolH, with MVAT added when Audit is checked. For example, Total 250,
        ' MVAT 37.5 and SolH 25 give 262.5, or 225 without Audit.
        If Audit.Checked = False Then
            SolNet.Text = Math.Round(Val(Total.Text) - Val(SolH.Text), Users_Digits)
        Else
            SolNet.Text = Math.Round(Val(Total.Text) + MVAT - Val(SolH.Text), Users_Digits)
        End If
        SumNumbers()
    End Sub

    Private Sub NumOrder_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, TSale.KeyDown, SolM.KeyDown, RMoney.KeyDown, SMoney.KeyDown, Pay.KeyDown, TPay.KeyDown, Customer.KeyDown, Discount.KeyDown, SolH.KeyDown, SalesMan.KeyDown
        '-------------------------------------------------------------------------------------------------
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NumInv.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 Then
            ' The number typed here is kept in SFind, so it also becomes the F11 grid search text.
            ' Matching uses both NumInv and the current NoInv. A hit reloads the card with
            ' Fill_Card(True); no hit leaves the current card shown.
            SFind = Microsoft.VisualBasic.InputBox("... أدخل رقم الطلب", STitle, SFind)
            If SFind = "" Then Exit Sub
            If DatabaseType = DBType.SqlServer Then
                GSQLCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = @NumInv And [NoInv] = @NoInv"
                GSQLCmd.Parameters.Clear()
                GSQLCmd.Parameters.AddWithValue("@NumInv", SFind)
                GSQLCmd.Parameters.AddWithValue("@NoInv", NoInv)
                GDR = GSQLCmd.ExecuteReader
                GSQLCmd.Parameters.Clear()
                GDR.Read()
                If GDR.HasRows = True Then
                    ' NumRec must change before Fill_Card, which loads the Stock_F row whose
                    ' Number equals NumRec.
                    NumRec = GDR.Item("Number")
                    GDR.Close()
                    Fill_Card(True)
                Else
                    GDR.Close()
                End If
            ElseIf DatabaseType = DBType.Access Then
                AccessCmd.CommandText = "Select [Number] From [Stock_F] Where [NumInv] = ? And [NoInv] = ?"
                AccessCmd.Parameters.Clear()
                AccessCmd.Parameters.AddWithValue("@NumInv", SFind)
                AccessCmd.Parameters.AddWithValue("@NoInv", NoInv)
                AccessDR = AccessCmd.ExecuteReader
                AccessCmd.Parameters.Clear()
                AccessDR.Read()
                If AccessDR.HasRows = True Then
                    NumRec = AccessDR.Item("Number")
                    AccessDR.Close()
                    Fill_Card(True)
                Else
                    AccessDR.Close()
                End If
            ElseIf DatabaseType = DBType.MySQL Then
                MySQLCmd.CommandText = "Select Number From Stock_F Where NumInv = @NumInv And NoInv = @NoInv"
                MySQLCmd.Parameters.Clear()
                MySQLCmd.Parameters.AddWithValue("@NumInv", SFind)
                MySQLCmd.Parameters.AddWithValue("@NoInv", NoInv)
                MyDR = MySQLCmd.ExecuteReader
                MySQLCmd.Parameters.Clear()
                MyDR.Read()
                If MyDR.HasRows = True Then
                    NumRec = MyDR.Item("Number")
                    MyDR.Close()
                    Fill_Card(True)
                Else
                    MyDR.Close()
                End If
            End If
        End If
    End Sub

    Private Sub SCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SCode.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
        ElseIf e.KeyCode = Keys.F4 And Users_CheckL(1) = True Then
            Dim F As New FrmALA1
            tCode = SCode.Text
            tName = SName.Text
            i = F.ShowDialog(Me)
            ' The code from column 1 of the picked row is written to SCode, which triggers the code
            ' lookup.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                SCode.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
            End If
            F.Dispose()
        End If
    End Sub

    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' Enter moves on only once an account is resolved (NumCode not 0). With no account, Enter
        ' behaves like F4 and opens the picker, or does nothing when Users_CheckL(1) is False.
        If e.KeyCode = Keys.Enter And NumCode <> 0 Then
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And NumCode = 0)) And Users_CheckL(1) = True Then
            Dim F As New FrmALA1
            tCode = SCode.Text
            tName = SName.Text
            i = F.ShowDialog(Me)
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                SCode.Text = F.DG.Item(1, F.DG.CurrentRow.Index).Value
            End If
            F.Dispose()
        End If
    End Sub

    Private Sub PayTime_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles PayTime.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            ' Leaving PayTime with Enter seeds the first grid row: an empty column 0 gets
            ' Users_Stock, and an empty column 1 gets Users_Group.
            If DG.Item(0, 0).Value = "" Then DG.Item(0, 0).Value = Users_Stock
            If DG.Item(1, 0).Value = "" Then DG.Item(1, 0).Value = Users_Group
        End If
    End Sub

    ''' <summary>
    ''' Text1, ACombo1 and TDate share one pattern. Enter writes the editor's value to the cell at
    ''' LastCol, LastRow through PSetCellValue, then moves to the column CCell returns for the
    ''' current one.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            '----------------------
            Case Keys.Enter
                '---------------
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                i = CCell(DG, DG.CurrentCell.ColumnIndex)
                ' When CCell returns -1, the edit moves to the next row at the column CCell gives
                ' for -1. If that row's columns 0 and 1 are empty, it inherits them from the row
                ' just left; column 1 is copied only while Users_Group is not empty.
                If i = -1 Then
                    gStr = DG.Item(0, DG.CurrentRow.Index).Value
                    gStr1 = DG.Item(1, DG.CurrentRow.Index).Value
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(CCell(DG, -1))
                    If DG.Item(0, DG.CurrentRow.Index).Value = "" Then DG.Item(0, DG.CurrentRow.Index).Value = gStr
                    If DG.Item(1, DG.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG.Item(1, DG.CurrentRow.Index).Value = gStr1
                Else
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                End If
                ' --------------------
            Case Keys.Escape
                ' ---------------
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
                ' --------------------
            Case Keys.Up
                ' Up and Down commit the value first, then send the arrow key to the grid so the
                ' current cell moves one row.
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")
                ' --------------------
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
                ' --------------------
        End Select
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling as Text1_KeyDown, for the drop-down editor; arrow keys are
    ''' not handled here.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            '----------------------
            Case Keys.Enter
                '---------------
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
                ' --------------------
            Case Keys.Escape
                ' ---------------
                bDoNotEdit = False
                ACombo1.Visible = False
                DG.Focus()
                ' --------------------
        End Select
    End Sub

    ''' <summary>
    ''' Same Enter and Escape handling, for the date editor, which has no Up or Down case.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            '----------------------
            Case Keys.Enter
                '---------------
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
                ' --------------------
            Case Keys.Escape
                ' ---------------
                bDoNotEdit = False
                TDate.Visible = False
                DG.Focus()
                ' --------------------
        End Select
    End Sub

End Class
