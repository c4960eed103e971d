' Edits grid DG in place by laying a floating editor over the current cell and copying its value
' back. pEditGrid picks the editor for the column and the pressed key, loads a combo's list where
' needed, and calls Activation_Item. Activation_Item records LastRow and LastCol, sets bDoNotEdit,
' then positions, sizes and focuses ACombo1, Text1 or TDate over the cell. PSetCellValue later
' writes whichever editor is visible into the cell, hides it and clears bDoNotEdit.
' Activation_FrmAL6 opens FrmALE6 and fills one grid row per chosen Stock_A record, inserting rows
' below as it goes and totalling through Sum_Qty.
Partial Public Class FrmSNE14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits the visible editor into cell (Col, Row). Text1 is checked first, then TDate, then
    ''' ACombo1, so at most one editor is committed per call.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' And binds tighter than Or here, so column 8 takes this branch whatever the flag,
                ' and columns 10 to 14 only when the flag is set. With the flag off, column 8
                ' would also qualify under the next test, so the outcome is the same.
                If (Col = 8) Or ((Col >= 10) And (Col <= 14)) And Users_Check(11) Then
                    ' Numeric columns store Val of the text: "12abc" gives 12 and an empty box
                    ' gives 0. Sum_Qty then recalculates from the changed cell.
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Call Sum_Qty(Col, Row)
                Else
                    If (Col >= 7) And (Col <= 14) And Users_Check(11) = False Then
                        .Item(Col, Row).Value = Val(Text1.Text)
                        Call Sum_Qty(Col, Row)
                    Else
                        ' Non-numeric text goes through Check_Wafa with the target cell rather
                        ' than being assigned directly.
                        Check_Wafa(Text1.Text, Col, Row)
                    End If
                End If
                Text1.Visible = False
            Else
                If TDate.Visible = True Then
                    ' The date is stored as dd/MM/yyyy text, the same format Ref uses when
                    ' loading.
                    .Item(Col, Row).Value = Format(TDate.Value, "dd/MM/yyyy")
                    TDate.Visible = False
                Else
                    If ACombo1.Visible = True Then
                        Check_Wafa(ACombo1.Text, Col, Row)
                        ACombo1.Visible = False
                    End If
                End If
            End If
            ' The flag is cleared on every path, including when no editor was visible, which ends
            ' the edit that Activation_Item began.
            bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' A selects the editor: 1 is the combo, 2 the text box, 3 the date picker. Any other value
    ''' only records the cell and sets bDoNotEdit.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Dim Rect As Rectangle
        ' The flag is raised and the cell recorded before the editor is shown, so PSetCellValue
        ' can later find the cell even after the current cell moves.
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                ' The display rectangle is relative to the grid, so DG's Left and Top are added
                ' below to place the editor in the grid's parent coordinates.
                Rect = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With
            ' The combo's length limit depends on the column. Columns with no matching case keep
            ' whatever limit was set last.
            If (LastCol = 0) Or (LastCol = 1) Then
                ACombo1.MaxLength = 50
            Else
                If (LastCol = 5) And Users_Check(11) Then
                    ACombo1.MaxLength = 30
                Else
                    If ((LastCol = 6) Or (LastCol = 7)) And Users_Check(11) Then
                        ACombo1.MaxLength = 50
                    Else
                        If ((LastCol = 5) Or (LastCol = 6)) And Users_Check(11) = False Then
                            ACombo1.MaxLength = 50
                        Else
                            If (LastCol = 9) And Users_Check(11) Then
                                ACombo1.MaxLength = 10
                            End If
                        End If
                    End If
                End If
            End If
            ' The editor takes the cell's size and colours, so it looks like the cell it covers.
            ACombo1.Size = DG.CurrentCell.Size
            ACombo1.Left = Rect.Left + DG.Left
            ACombo1.Top = Rect.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        Else
            If A = 2 Then
                With DG.CurrentCell
                    Rect = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                ' Text limits: column 2 allows 20 characters, columns 3 and 15 allow 50, column 4
                ' allows 30, and every other column allows 12.
                If (LastCol = 2) Then
                    Text1.MaxLength = 20
                Else
                    If (LastCol = 3) Or (LastCol = 15) Then
                        Text1.MaxLength = 50
                    Else
                        If (LastCol = 4) Then
                            Text1.MaxLength = 30
                        Else
                            Text1.MaxLength = 12
                        End If
                    End If
                End If
                Text1.Size = DG.CurrentCell.Size
                Text1.Left = Rect.Left + DG.Left
                Text1.Top = Rect.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            Else
                If A = 3 Then
                    With DG.CurrentCell
                        Rect = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    End With
                    TDate.Size = DG.CurrentCell.Size
                    TDate.Left = Rect.Left + DG.Left
                    TDate.Top = Rect.Top + DG.Top
                    TDate.BackColor = DG.CurrentCell.Style.BackColor
                    TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                    TDate.Visible = True
                    TDate.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs only when Users_CheckL(11) is set. The incoming Row is ignored, because both result
    ''' branches reset it to the current row.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) Then
            Dim F As New FrmALE6
            ' These shared fields are set before the dialog opens.
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' The DialogResult is kept as a number in i: 6 is Yes and 1 is OK. i is reused as a
            ' counter below, so it is tested first.
            i = F.ShowDialog(Me)
            If i = 6 Then
                Row = DG.CurrentRow.Index
                ' With Yes, every Stock_A item marked 'X' is loaded, narrowed by the SSP(1) text
                ' appended to the query, and ordered by code.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                ' Table rows are zero-based, so record i is read at index i - 1.
                For i = 1 To DS.Tables("Stock_A").Rows.Count
                    ' The stock column defaults to Users_Stock only when it is blank; a stock
                    ' already chosen is kept.
                    If DG.Item(0, Row).Value = "" Then
                        DG.Item(0, Row).Value = Users_Stock
                    End If
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NameA").ToString
                    If Users_Check(11) Then
                        ' DefType chooses between the Type1/Serial1 pair and the Type2/Serial2
                        ' pair.
                        If CBool(DS.Tables("Stock_A").Rows(i - 1).Item("DefType").ToString) Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Color").ToString
                        ' A quantity that is blank or zero becomes 1, while a quantity already
                        ' typed is kept.
                        If Val(DG.Item(8, Row).Value) = 0 Then
                            DG.Item(8, Row).Value = 1
                        End If
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NH").ToString
                        ' A non-zero Users_ACC_T_VAT overrides the item's own VAT for every row.
                        If Not (Users_ACC_T_VAT = 0) Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("VAT").ToString
                        End If
                        ' The unit price is looked up from the item code, SCode, the chosen type,
                        ' TSale, Val of SolM and SMoney.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then
                            DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                        End If
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(i - 1).Item("DefType").ToString) Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then
                            DG.Item(7, Row).Value = 1
                        End If
                        ' In this layout column 8 holds NumType and column 9 holds quantity times
                        ' NumType, rounded half to even to Users_Digits places. For example, 2.5 ×
                        ' 1.25 = 3.125 becomes 3.12 with two digits.
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NumType").ToString
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NH").ToString
                        If Not (Users_ACC_T_VAT = 0) Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("VAT").ToString
                        End If
                        ' In this layout the price always uses Type1, whatever DefType says.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(i - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then
                            DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NameE").ToString
                    ' Column 20 is filled from the current table row and column 9.
                    DG.Item(20, Row).Value = Read_KG(DS, i - 1, DG.Item(9, Row).Value)
                    ' Totals are recalculated after each item, before the next row is inserted.
                    Call Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    ' A new row is inserted below only while more records remain, so no empty row
                    ' is left after the last item. The current cell moves down in the same column.
                    If i < DS.Tables("Stock_A").Rows.Count Then
                        Row += 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets the grid repaint between items, and also lets other queued
                    ' events run partway through the fill.
                    Application.DoEvents()
                Next
                ' DS.Clear empties every table in the DataSet, not just Stock_A.
                DS.Clear()
            Else
                ' With OK, only the rows the user selected in the dialog's grid are copied.
                If i = 1 Then
                    i = 0
                    Row = DG.CurrentRow.Index
                    Dim bRowPending As Boolean = False
                    Dim MyDGRow As DataGridViewRow
                    ' i counts processed selections. It is compared with the selection count to
                    ' decide whether another grid row is needed.
                    For Each MyDGRow In F.DG.SelectedRows
                        ' Each selection is looked up by the Number value in column 0 of the
                        ' dialog's grid.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & F.DG.Item(0, MyDGRow.Index).Value, "Stock_A", DS)
                        i = i + 1
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' A row pending from the previous item is now being filled, so it is
                            ' no longer pending.
                            bRowPending = False
                            If DG.Item(0, Row).Value = "" Then
                                DG.Item(0, Row).Value = Users_Stock
                            End If
                            DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            If Users_Check(11) Then
                                If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
                                    DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                    DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                    DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(DG.Item(8, Row).Value) = 0 Then
                                    DG.Item(8, Row).Value = 1
                                End If
                                DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                                If Not (Users_ACC_T_VAT = 0) Then
                                    DG.Item(11, Row).Value = Users_ACC_T_VAT
                                Else
                                    DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                                End If
                                DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                                If Users_CheckL(16) Then
                                    DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                                End If
                            Else
                                If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
                                    DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(DG.Item(7, Row).Value) = 0 Then
                                    DG.Item(7, Row).Value = 1
                                End If
                                DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                                DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                                DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                                If Not (Users_ACC_T_VAT = 0) Then
                                    DG.Item(11, Row).Value = Users_ACC_T_VAT
                                Else
                                    DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                                End If
                                DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                                If Users_CheckL(16) Then
                                    DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                                End If
                            End If
                            DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                            DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                            Call Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                            ' Example: with three selections where the third has no record, the
                            ' second item inserts a row and marks it pending. The third finds
                            ' nothing, so that row is removed after the loop.
                            If i < F.DG.SelectedRows.Count Then
                                Row += 1
                                DG.Rows.Insert(Row)
                                DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                                bRowPending = True
                            End If
                            Application.DoEvents()
                        End If
                        ' The DataSet is cleared after each lookup, so the next query does not mix
                        ' in earlier rows.
                        DS.Clear()
                    Next
                    ' A row inserted ahead of selections that had no record is removed again.
                    If bRowPending Then DG.Rows.RemoveAt(Row)
                End If
            End If
            ' The dialog is disposed only after its selected rows have been read.
            F.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Opens the editor that suits cell (Col, Row) for KeyCode. A character 0 starts editing on the
    ''' cell's current value; a printable key starts an empty editor and passes the key into it.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        ' Columns 18 and up are filled by code only and cannot be edited here.
        If Col >= 18 Then Exit Sub
        ' ASCII 13 (carriage return) and 27 (escape) open no editor.
        If Not Asc(KeyCode) = 13 And Not Asc(KeyCode) = 27 Then
            If Asc(KeyCode) = 0 Then
                ' Each list is loaded before Activation_Item shows the combo, and the cell text is
                ' assigned last, so filling the list does not replace the text.
                If Col = 0 Then
                    Call Read_Stock(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 1 Then
                    Call Read_SGroup(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) Then
                    ' Serial and Type lists depend on the item code in column 2 of the same row.
                    Call Read_Serial(ACombo1, DG.Item(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) Then
                    Call Read_Text(ACombo1, "Stock_B", "Mensure")
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 7 And Users_Check(11) Then
                    Call Read_Text(ACombo1, "Stock_B", "Color")
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Call Read_Text(ACombo1, "Stock_B", "Mensure")
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) = False Then
                    Call Read_Text(ACombo1, "Stock_B", "Color")
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 9 And Users_Check(11) Then
                    Call Read_Type(ACombo1, DG.Item(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 16 Or Col = 17 Then
                    Call Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Call Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' SendKeys delivers {End} to the editor that Activation_Item just focused, putting
                ' the caret after the existing text. The date picker is skipped.
                If Col <> 16 And Col <> 17 Then SendKeys.Send("{End}")
            Else
                If Col = 0 Then
                    Call Read_Stock(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    ' The editor is opened empty and the typed key is then re-sent to it, so the
                    ' keystroke that started editing is not lost.
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 1 Then
                    Call Read_SGroup(ACombo1)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                    Call Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                ElseIf Col = 4 And Not (Asc(KeyCode) = 22) Then
                    Call Activation_Item(2)
                    Text1.Text = KeyCode
                    Text1.SelectionStart = (Text1.Text.Length)
                ElseIf Col = 5 And Users_Check(11) Then
                    Call Read_Serial(ACombo1, DG.Item(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) Then
                    Call Read_Text(ACombo1, "Stock_B", "Mensure")
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 7 And Users_Check(11) Then
                    Call Read_Text(ACombo1, "Stock_B", "Color")
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Call Read_Text(ACombo1, "Stock_B", "Mensure")
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) = False Then
                    Call Read_Text(ACombo1, "Stock_B", "Color")
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 9 And Users_Check(11) Then
                    Call Read_Type(ACombo1, DG.Item(2, Row).Value)
                    Call Activation_Item(1)
                    ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 16 Or Col = 17 Then
                    Call Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Call Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub

End Class
