' Turns keys pressed in the sale form's entry fields into grid rows, focus moves and account
' choices. The code and serial fields look the typed value up in the stock tables through the
' shared dataset DS, then call Add_To_DG1, then clear DS and the field for the next scan. The
' header fields turn Enter into Tab. SName opens the FrmALE2 picker and loads the chosen account's
' fields. Text1 and ACombo1 edit DG1 cells in place and move the current cell when Enter is
' pressed.
Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    Private Sub BCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles BCode.KeyDown
        On Error Resume Next
        ' Nothing here checks whether the lookup found anything, because Add_To_DG1 beeps and adds
        ' no row when DS holds no Stock_A row.
        If e.KeyCode = Keys.Enter And BCode.Text <> "" Then
            ' Doubling each single quote keeps the typed code a literal inside the SQL string, so
            ' a code like O'K becomes 'O''K'.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode.Text, "'", "''") & "'" & SSP(1), "Stock_A", DS)
            ' With Is_Scale False, Add_To_DG1 can merge the scan into an existing line with the
            ' same code and skips the scale-barcode quantity and price steps.
            Is_Scale = False
            Add_To_DG1("Stock_A", -1)               'Add Row In DG1
            ' Clearing DS drops this lookup's rows, so the next scan's row count and row 0 come
            ' only from its own query.
            DS.Clear()
            BCode.Text = ""
            BCode.Focus()
        End If
    End Sub

    Private Sub BSerial_TextChanged(sender As Object, e As System.EventArgs) Handles BSerial.TextChanged
        On Error Resume Next
        ' With Users_Check(23) False, each text change tries a lookup at once; the text stays until
        ' it matches. Setting the text to "" below fires this event again, but the empty-text test
        ' stops it there.
        If Users_Check(23) = False And BSerial.Text <> "" And Users_Check(11) = True Then
            ' Add_To_DG1 only merges for Stock_A, so every matched serial adds a new grid line.
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] = '" & Replace(BSerial.Text, "'", "''") & "'", "Stock_G", DS)
            If DS.Tables("Stock_G").Rows.Count = 0 Then Exit Sub
            Is_Scale = False
            Add_To_DG1("Stock_G", -1)               'Add Row In DG1
            DS.Clear()
            BSerial.Text = ""
            BSerial.Focus()
        End If
    End Sub

    Private Sub BSerial_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles BSerial.KeyDown
        On Error Resume Next
        ' This path needs Users_Check(11) but ignores Users_Check(23), so Enter still works when
        ' automatic lookup on typing is off.
        If e.KeyCode = Keys.Enter And BSerial.Text <> "" And Users_Check(11) = True Then
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] = '" & Replace(BSerial.Text, "'", "''") & "'", "Stock_G", DS)
            Is_Scale = False
            Add_To_DG1("Stock_G", -1)               'Add Row In DG1
            DS.Clear()
            BSerial.Text = ""
            BSerial.Focus()
        End If
    End Sub

    Private Sub NumInv_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SDate.KeyDown, NumInv.KeyDown, RMoney.KeyDown, SMoney.KeyDown, Customer.KeyDown, PayTime.KeyDown, SolOther.KeyDown, SalesMan.KeyDown, SolH.KeyDown, MVAT.KeyDown, TSale.KeyDown, TPay.KeyDown
        ' SendKeys passes Tab to the focused control, so Enter moves to the next control in tab
        ' order.
        If e.KeyCode = Keys.Enter Then SendKeys.Send("{TAB}")
    End Sub

    Private Sub SName_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SName.KeyDown
        On Error Resume Next
        ' A non-empty SCode means an account is already chosen, so Enter only moves on. With SCode
        ' empty, Enter opens the picker just as F4 does, if Users_EmpChk(11) allows it.
        If e.KeyCode = Keys.Enter And SCode <> "" Then          'Send Tab
            SendKeys.Send("{TAB}")
        Else
            If (e.KeyCode = Keys.F4 Or (e.KeyCode = Keys.Enter And SCode = "")) And Users_EmpChk(11) Then
                Dim F As New FrmALE2            'Chang From Record of Account
                tCode = ""          'For Begin
                tName = ""
                i = F.ShowDialog(Me)             'Show Form
                ' Any result other than OK or Yes leaves the current account unchanged.
                If i = Windows.Forms.DialogResult.OK Or i = Windows.Forms.DialogResult.Yes Then          'Alter It Or InsCl It
                    Dim dsAcc As New DataSet
                    ' The code comes from column 1 of the picker grid's current row. It is read
                    ' after ShowDialog returns and before F.Dispose.
                    SCode = F.DG.Item(1, F.DG.CurrentRow.Index).Value
                    ' If no row with [Mos] = 1 matches, SCode keeps the picked code but the name
                    ' and the other fields stay as they were.
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "' And [Mos] = 1", "ACC_A", dsAcc)
                    If dsAcc.Tables("ACC_A").Rows.Count > 0 Then
                        ' Zeroing first means that, under On Error Resume Next, a failed
                        ' conversion leaves 0 rather than the previous account's number or
                        ' discount.
                        NumCode = 0 : Discount = 0
                        NumCode = dsAcc.Tables("ACC_A").Rows(0).Item("Number").ToString
                        SName.Text = dsAcc.Tables("ACC_A").Rows(0).Item("Name").ToString
                        Discount = dsAcc.Tables("ACC_A").Rows(0).Item("Discount").ToString
                        TSale.Text = dsAcc.Tables("ACC_A").Rows(0).Item("TSale").ToString
                        ' An empty KindR leaves whatever salesman is already shown.
                        If dsAcc.Tables("ACC_A").Rows(0).Item("KindR").ToString <> "" Then
                            SalesMan.Text = dsAcc.Tables("ACC_A").Rows(0).Item("KindR").ToString
                        End If
                    End If
                    dsAcc.Clear()
                End If
                F.Dispose()
            End If
        End If
    End Sub

    Private Sub SolM_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles SolM.KeyDown
        On Error Resume Next
        If e.KeyCode = Keys.Enter Then              'Send TAB
            SendKeys.Send("{TAB}")
            ' Leaving SolM fills the first grid row's store and group, in columns 0 and 1, with
            ' the user defaults when they are empty.
            If DG1.Item(0, 0).Value = "" Then DG1.Item(0, 0).Value = Users_Stock            'Empty The Store
            If DG1.Item(1, 0).Value = "" Then DG1.Item(1, 0).Value = Users_Group            'Empty The Group
        End If
    End Sub

    Private Sub Text1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' LastCol and LastRow give PSetCellValue the cell the editor was over, before
                ' focus goes back to DG1.
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                ' The code treats -1 from CCell as the end of the row, and CCell(DG1, -1) as the
                ' column where a new row starts.
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    ' The store and group are kept before the move so they can fill the next row's
                    ' empty cells. For example, if row 3 has store S1, a blank row 4 gets S1. The
                    ' group is copied only when Users_Group is set.
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If

            Case Keys.Escape
                ' Escape hides the editor without calling PSetCellValue, so the typed value is not
                ' passed back to the grid.
                bDoNotEdit = False
                Text1.Visible = False
                DG1.Focus()

            Case Keys.Up
                ' Focus must be on DG1 before the arrow key is sent, so that the grid, not the
                ' editor, moves the selection.
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Up}")

            Case Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' Enter and Escape work as in Text1. Up and Down are not handled here, so they stay with the
    ''' combo.
    ''' </summary>
    Private Sub ACombo1_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG1.Focus()
                i = CCell(DG1, DG1.CurrentCell.ColumnIndex)
                If i = -1 Then
                    gStr = DG1.Item(0, DG1.CurrentRow.Index).Value
                    gStr1 = DG1.Item(1, DG1.CurrentRow.Index).Value
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index + 1).Cells(CCell(DG1, -1))
                    If DG1.Item(0, DG1.CurrentRow.Index).Value = "" Then DG1.Item(0, DG1.CurrentRow.Index).Value = gStr
                    If DG1.Item(1, DG1.CurrentRow.Index).Value = "" And Users_Group <> "" Then DG1.Item(1, DG1.CurrentRow.Index).Value = gStr1
                Else
                    DG1.CurrentCell = DG1.Rows(DG1.CurrentRow.Index).Cells(i)
                End If

            Case Keys.Escape
                bDoNotEdit = False
                ACombo1.Visible = False
                DG1.Focus()
        End Select
    End Sub
End Class
