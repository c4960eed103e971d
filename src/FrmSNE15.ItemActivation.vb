' Edits DG cells through three overlay editors: the combo box ACombo1, the text box Text1 and the
' date picker TDate. It also fills lines from the FrmALE6 item search. pEditGrid picks the editor
' for a column and key, fills its list where needed and calls Activation_Item, which sets
' bDoNotEdit, records LastRow and LastCol, and places the editor over the current cell.
' PSetCellValue later writes the visible editor's value back, recalculating through Sum_Qty for
' numeric columns, then hides the editor and clears bDoNotEdit. Users_Check(11) switches the
' column layout throughout.
Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the first visible editor, checked in the order Text1, TDate, ACombo1, is written back.
    ''' bDoNotEdit is cleared even when no editor is visible.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible Then
                ' And binds tighter than Or, so this reads Col = 8 Or (Col from 10 to 14). Numeric
                ' columns store Val of the text, so "12.5kg" becomes 12.5 and an empty box becomes
                ' 0, and then Sum_Qty recalculates the row.
                If (Col = 8 Or Col >= 10 And Col <= 14) And Users_Check(11) = True Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    ' Without flag 11 the whole range 7 to 14 is numeric. Every other column
                    ' passes the raw text to Check_Wafa.
                    If Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                        .Item(Col, Row).Value = Val(Text1.Text)
                        Sum_Qty(Col, Row)
                    Else
                        Check_Wafa(Text1.Text, Col, Row)
                    End If
                End If
                Text1.Visible = False

            ElseIf TDate.Visible Then
                ' Dates are stored as dd/MM/yyyy text, the same format Ref writes when loading.
                .Item(Col, Row).Value = Format(TDate.Value, "dd/MM/yyyy")
                TDate.Visible = False
            Else
                If ACombo1.Visible Then
                    Check_Wafa(ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If

            End If
        End With
        bDoNotEdit = False
    End Sub
    ''' <summary>
    ''' A selects the editor: 1 for the combo, 2 for the text box, 3 for the date picker. Any other
    ''' value only sets bDoNotEdit and records the cell. bDoNotEdit stays True until PSetCellValue
    ''' runs.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Dim Rect1 As Rectangle
        bDoNotEdit = True
        ' LastRow and LastCol are captured before focus moves to the editor, while CurrentCell is
        ' still the cell being edited.
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                ' The cell rectangle is relative to DG and clipped to its visible part. Adding
                ' DG.Left and DG.Top gives a position in DG's container, and the editor copies the
                ' cell's size and colours so it sits over the cell.
                Rect1 = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With
            ' Columns not listed here keep whatever MaxLength the combo had from the previous
            ' edit.
            If LastCol = 0 Or LastCol = 1 Then
                ACombo1.MaxLength = 50
            ElseIf LastCol = 5 And Users_Check(11) = True Then
                ACombo1.MaxLength = 30
            ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) = True Then
                ACombo1.MaxLength = 50
            ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                ACombo1.MaxLength = 50
            ElseIf LastCol = 9 And Users_Check(11) = True Then
                ACombo1.MaxLength = 10
            End If
            ACombo1.Size = DG.CurrentCell.Size
            ACombo1.Left = Rect1.Left + DG.Left
            ACombo1.Top = Rect1.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ' Focus moves to the editor so that keys sent afterwards by pEditGrid through SendKeys
            ' reach it.
            ACombo1.Focus()
        ElseIf A = 2 Then
            With DG.CurrentCell
                Rect1 = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With
            ' Column 2 allows 20 characters, columns 3 and 15 allow 50, column 4 allows 30, and
            ' every other column 12, which also bounds the numeric entries.
            If LastCol = 2 Then
                Text1.MaxLength = 20
            ElseIf LastCol = 3 Or LastCol = 15 Then
                Text1.MaxLength = 50
            ElseIf LastCol = 4 Then
                Text1.MaxLength = 30
            Else
                Text1.MaxLength = 12
            End If
            Text1.Size = DG.CurrentCell.Size
            Text1.Left = Rect1.Left + DG.Left
            Text1.Top = Rect1.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
        ElseIf A = 3 Then
            With DG.CurrentCell
                Rect1 = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With
            TDate.Size = DG.CurrentCell.Size
            TDate.Left = Rect1.Left + DG.Left
            TDate.Top = Rect1.Top + DG.Top
            TDate.BackColor = DG.CurrentCell.Style.BackColor
            TDate.ForeColor = DG.CurrentCell.Style.ForeColor
            TDate.Visible = True
            TDate.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Runs only when Users_CheckL(11) is set. tCode, tName and tGroup are assigned before the
    ''' dialog is shown, so they hold the given values while it runs. The result is kept in i: 6 is
    ''' DialogResult.Yes and 1 is DialogResult.OK, and other results change nothing. The Row
    ''' argument is replaced by the current row index in both branches.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = True Then
            Dim tSearch As New FrmALE6
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            i = tSearch.ShowDialog(Me)
            ' On the Yes path, every Stock_A record marked SSelect = 'X', with the SSP(1) text
            ' appended to the condition, is written into consecutive rows starting at the current
            ' one, in Code order.
            If i = 6 Then
                Row = DG.CurrentRow.Index

                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    ' An existing store in column 0 is kept; Users_Stock is used only when the
                    ' cell is empty.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' DefType True picks Type1 and Serial1; otherwise Type2 and Serial2 are
                        ' used.
                        If CBool(DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString) = True Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                        ' A quantity that is empty or zero becomes 1, while an existing quantity
                        ' is kept.
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                        ' A non-zero Users_ACC_T_VAT overrides the item's own VAT.
                        If Not Users_ACC_T_VAT = 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                        End If
                        ' The price is computed after column 9 is set, because Get_UPrice receives
                        ' that type.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString) = True Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NumType").ToString
                        ' Column 9 is quantity times NumType, rounded to Users_Digits places. For
                        ' example, 3 and 12 give 36, and 2.5 and 0.333 with 2 digits give 0.83.
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                        End If
                        ' In this layout the price always uses Type1, whatever DefType holds.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString
                    DG.Item(20, Row).Value = Read_KG(DS, n - 1, DG.Item(9, Row).Value)

                    ' Sum_Qty runs for each filled row. A new row is inserted below and made
                    ' current only while records remain, so the last record leaves no blank row.
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    If n < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets the grid repaint between items.
                    Application.DoEvents()
                Next
                ' DS.Clear empties every table in DS.
                DS.Clear()
            ElseIf i = 1 Then
                ' On the OK path, each row selected in the dialog's grid is looked up in Stock_A
                ' by the Number in its column 0. i is reused to count the selections processed,
                ' whether found or not.
                i = 0
                Row = DG.CurrentRow.Index
                Dim bRowPending As Boolean = False
                For Each Row1 As DataGridViewRow In tSearch.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & tSearch.DG.Item(0, Row1.Index).Value, "Stock_A", DS)
                    i = i + 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' bRowPending is True only while the row just inserted is still empty.
                        ' With three selections where the third has no record, the row inserted
                        ' after the second stays pending.
                        bRowPending = False
                        If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                        ' Each selection uses the same column mapping as the Yes path, but from
                        ' the single record read for that selection.
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) = True Then
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then
                                DG.Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            End If
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                        Else
                            If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) = True Then
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                            DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then
                                DG.Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            End If
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                        DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)

                        Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                        ' A row is inserted whenever more selections remain, even if those
                        ' selections later turn out to have no record.
                        If i < tSearch.DG.SelectedRows.Count Then
                            Row = Row + 1
                            DG.Rows.Insert(Row)
                            DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                            bRowPending = True
                        End If
                        Application.DoEvents()
                    End If
                    ' DS is emptied after each selection so that Rows(0) on the next pass cannot
                    ' be a row from this one.
                    DS.Clear()
                Next
                ' A row inserted ahead of selections that had no record is removed again.
                If bRowPending Then DG.Rows.RemoveAt(Row)
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after its grid has been read.
            tSearch.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Only columns 0 to 17 can be edited this way, and Enter (13) and Escape (27) do nothing. For
    ''' combo columns the list is filled before Activation_Item shows the box, and the text is set
    ''' afterwards.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Col < 18 Then
            If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
                ' With code 0 (F2) the editor opens preloaded with the cell's current value. With any
                ' other key it opens empty and receives the typed key.
                If Asc(KeyCode) = 0 Then
                    If Col = 0 Then
                        Read_Stock(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = True Then
                        ' The Serial and Type lists depend on the item code in column 2 of the
                        ' same row.
                        Read_Serial(ACombo1, DG.Item(2, Row).Value)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = True Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 7 And Users_Check(11) = True Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 9 And Users_Check(11) = True Then
                        Read_Type(ACombo1, DG.Item(2, Row).Value)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 16 Or Col = 17 Then
                        ' An empty date cell opens at SDate; otherwise Cell_Date converts the
                        ' stored text.
                        Activation_Item(3)
                        If DG.Item(Col, Row).Value = "" Then
                            TDate.Value = SDate.Value
                        Else
                            TDate.Value = Cell_Date(DG.Item(Col, Row).Value)
                        End If
                    Else
                        Activation_Item(2)
                        Text1.Text = DG.Item(Col, Row).Value
                    End If
                    ' {End} moves the caret past the preloaded text. It is not sent for the date
                    ' picker.
                    If Col <> 16 And Col <> 17 Then
                        SendKeys.Send("{End}")
                    End If
                Else
                    ' For a typed key the editor opens empty and SendKeyText(KeyCode) is replayed
                    ' through SendKeys. The key reaches the editor because Activation_Item has
                    ' given it focus.
                    If Col = 0 Then
                        Read_Stock(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 And Asc(KeyCode) = 22 Then

                        ' Character 22 is Ctrl+V, so it is replayed into the empty text box to
                        ' paste, and {End} then moves the caret to the end of the pasted text.
                        Activation_Item(2)
                        Text1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        SendKeys.Send("{End}")
                    ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                        ' Any other key in column 4 is set directly as the text, with the caret
                        ' after it, instead of being sent.
                        Activation_Item(2)
                        Text1.Text = KeyCode
                        Text1.SelectionStart = Text1.Text.Length
                    ElseIf Col = 5 And Users_Check(11) = True Then
                        Read_Serial(ACombo1, DG.Item(2, Row).Value)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = True Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 7 And Users_Check(11) = True Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 9 And Users_Check(11) = True Then
                        Read_Type(ACombo1, DG.Item(2, Row).Value)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 16 Or Col = 17 Then
                        ' For date columns the key is not forwarded; the picker just opens on the
                        ' cell's date or on SDate.
                        Activation_Item(3)
                        If DG.Item(Col, Row).Value = "" Then
                            TDate.Value = SDate.Value
                        Else
                            TDate.Value = Cell_Date(DG.Item(Col, Row).Value)
                        End If
                    Else
                        ' Every column not matched above, such as the code, name and numeric
                        ' columns, opens the text box with the key replayed into it.
                        Activation_Item(2)
                        Text1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        SendKeys.Send("{End}")
                    End If
                End If
            End If
        End If
    End Sub
End Class
