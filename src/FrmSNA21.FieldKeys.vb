' Keyboard handlers for the form's entry fields. The code and serial boxes look up a single
' Stock_A or Stock_G row into the shared DS, hand it to Add_To_DG1, then clear DS and the box for
' the next entry. Header fields turn Enter into Tab. The customer name field opens FrmALA2 and
' loads number, discount, TSale and salesman from ACC_A. The editors Text1 and ACombo1 write their
' value back through PSetCellValue before DG1 moves to the next cell.
Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    '///////////////////////////////////////////////////////

    Private Sub BCode_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BCode.KeyDown
        On Error Resume Next
        ' Enter sends the typed code to Stock_A with the SSP(1) suffix appended. There is no row
        ' check here, so an unknown code reaches Add_To_DG1, which plays the beep instead of
        ' adding a line.
        If e.KeyCode = Keys.Enter And BCode.Text <> "" Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
            ' Is_Scale is reset because Add_To_DG1 reads it. With False it runs its merge search
            ' for an existing row and skips the weight and price branch.
            Is_Scale = False
            Add_To_DG1("Stock_A", -1)
            ' DS is emptied so the next lookup does not find this item's row still loaded.
            DS.Clear()
            BCode.Text = ""
            BCode.Focus()
        End If
    End Sub
    Private Sub BSerial_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BSerial.TextChanged
        On Error Resume Next
        ' Unless Users_Check(23) is set, a serial is added as soon as the text typed so far matches
        ' one, with no Enter needed. Clearing the box re-fires this event, and the empty-text check
        ' stops a second lookup.
        If Users_Check(23) = False And BSerial.Text <> "" And Users_Check(11) = True Then
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] = '" & Replace(BSerial.Text, "'", "''") & "'", "Stock_G", DS)
            ' A serial that is not complete yet matches nothing and returns quietly, so typing can
            ' go on.
            If DS.Tables("Stock_G").Rows.Count = 0 Then Exit Sub
            Is_Scale = False
            Add_To_DG1("Stock_G", -1)
            DS.Clear()
            BSerial.Text = ""
            BSerial.Focus()
        End If
    End Sub
    Private Sub BSerial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles BSerial.KeyDown
        On Error Resume Next
        ' Enter adds by serial only when Users_Check(11) is set. An unmatched serial reaches
        ' Add_To_DG1 and beeps.
        If e.KeyCode = Keys.Enter And BSerial.Text <> "" And Users_Check(11) = True Then
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] = '" & Replace(BSerial.Text, "'", "''") & "'", "Stock_G", DS)
            Is_Scale = False
            Add_To_DG1("Stock_G", -1)
            DS.Clear()
            BSerial.Text = ""
            BSerial.Focus()
        End If
    End Sub
    '///////////////////////////////////////////////////////
    Private Sub NumInv_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, RMoney.KeyDown, SMoney.KeyDown, Customer.KeyDown, PayTime.KeyDown, SolOther.KeyDown, SalesMan.KeyDown, SolH.KeyDown, MVAT.KeyDown, TSale.KeyDown, TPay.KeyDown
        ' Each listed header field passes focus to the next control by sending Tab.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub
    '///////////////////////////////////////////////////////
    Private Sub SName_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' Once SCode holds a customer, Enter just moves on. With no customer, Enter or F4 opens
        ' the FrmALA2 picker, but only when Users_EmpChk(11) allows it.
        If e.KeyCode = Keys.Enter And SCode <> "" Then
            SendKeys.Send("{TAB}")
        ElseIf (e.KeyCode = Keys.Enter And SCode = "" Or e.KeyCode = Keys.F4) And Users_EmpChk(11) = True Then
            Dim frm As New FrmALA2
            tCode = "" : tName = ""
            i = frm.ShowDialog(Me)
            ' Any close other than OK or Yes leaves the current customer unchanged.
            If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then
                Dim DS1 As New DataSet
                ' SCode is taken from column 1 of the dialog's current row. It is kept even when
                ' the ACC_A lookup below finds no row with Mos = 1.
                SCode = frm.DG(1, frm.DG.CurrentRow.Index).Value
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [Mos] = 1", "ACC_A", DS1)
                If DS1.Tables("ACC_A").Rows.Count > 0 Then
                    ' Both values are zeroed first, so a failed conversion under On Error Resume
                    ' Next leaves 0 instead of the previous customer's value.
                    NumCode = 0 : Discount = 0
                    NumCode = CInt(DS1.Tables("ACC_A").Rows(0).Item("Number").ToString)
                    SName.Text = DS1.Tables("ACC_A").Rows(0).Item("Name").ToString
                    Discount = CDbl(DS1.Tables("ACC_A").Rows(0).Item("Discount").ToString)
                    TSale.Text = DS1.Tables("ACC_A").Rows(0).Item("TSale").ToString
                    ' SalesMan is only overwritten when the account's KindR has text.
                    If DS1.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then _
                        SalesMan.Text = DS1.Tables("ACC_A").Rows(0).Item("KindR").ToString
                End If
                DS1.Clear()
            End If
            frm.Dispose()
        End If
    End Sub
    '///////////////////////////////////////////////////////
    Private Sub SolM_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles SolM.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{TAB}")
            ' Empty cells in the first row's columns 0 and 1 get Users_Stock and Users_Group.
            If (DG1.Item(0, 0).Value = "") Then DG1.Item(0, 0).Value = Users_Stock
            If (DG1.Item(1, 0).Value = "") Then DG1.Item(1, 0).Value = Users_Group
        End If
    End Sub
    '///////////////////////////////////////////////////////
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' The value is committed first, then focus returns to DG1. CCell gives the next
                ' column, or -1 at the row's end, which moves to the next row and copies columns 0
                ' and 1 down when they are empty.
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    'ใส่รหัสคลังอัตโนมัติ
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                ' Escape hides the editor without calling PSetCellValue, so the typed value is not
                ' written through it.
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()
            Case Keys.Up
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                ' The value is committed, then the arrow key is replayed on the grid so the
                ' selection moves up or down a row.
                SendKeys.Send("{Up}")
            Case Keys.Down
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    '///////////////////////////////////////////////////////
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        ' Same flow as Text1 for the combo editor, except that Up and Down are not handled here.
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                Call PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then _
                        DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If
            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub
    '///////////////////////////////////////////////////////
End Class
