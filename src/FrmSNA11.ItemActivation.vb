' Runs in-place editing of the DG grid and adds stock items to it. Activation_Item opens one
' overlay editor over the current cell, records that cell in LastRow and LastCol, and sets
' bDoNotEdit. PSetCellValue writes the visible editor's value back, checks quantity against stock
' balance and unit price against a minimum, calls Sum_Qty, and clears bDoNotEdit.
' Activation_FrmAL6 opens the FrmALA6 picker and fills one line per chosen Stock_A item, inserting
' rows below the current one. All three rely on the column order that Users_Check(11) selects.
Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

    '///////////////////////////////////////////////////////////////////////////////////
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        ' Failing statements are skipped one at a time, so the editor is still hidden at the end
        ' even if a lookup or conversion fails.
        On Error Resume Next
        With DG
            ' The editors are checked in the order Text1, TDate, ACombo1, and only the first
            ' visible one is written back.
            If Text1.Visible = True Then
                ' Numeric columns depend on the layout: 8 and 10 to 14 with Users_Check(11) on, 7
                ' to 14 with it off. The quantity column is 8 or 7 respectively.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    ' The stock check runs only for the quantity column, only under
                    ' Users_EmpChk(94), and only while Users_CheckL(0) is off.
                    If Users_EmpChk(94) = True And Col = 8 And Users_CheckL(0) = False Then
                        ' Column 18 holds the stock balance, which Activation_FrmAL6 fills only
                        ' when Users_CheckL(16) is on; without it the balance is read here. When
                        ' the request is too large, Text1 is reset to the cell's old value so the
                        ' Val assignment below writes back the previous quantity.
                        If Val(Text1.Text) > If(Users_CheckL(16), .Item(18, Row).Value, Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)) Then
                            MsgBox("الكمية المطلوبة أكثر من الكمية المتوفرة في المستودع", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    ' Val keeps the leading number and drops the rest: '12abc' stores 12, and text
                    ' with no leading number stores 0.
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Call Sum_Qty(Col, Row)
                    ' The minimum-price check covers edits to columns 10, 12 or 13 and runs after
                    ' Sum_Qty, so it compares whatever column 12 holds at that point.
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        ' The item is looked up by the code in column 2, with single quotes
                        ' doubled so the code stays inside the SQL literal; SSP(1) is appended to
                        ' the filter.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' Sale01 applies when column 9 equals Type1, and Sale11 when it equals
                            ' Type2. Example: Sale01 = 5 with 4 in column 12 raises the price to 5
                            ' and runs Sum_Qty again; a price of 5 or more is kept.
                            If DS.Tables("Stock_A").Rows.Item(0).Item("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows.Item(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Sale01").ToString
                                Call Sum_Qty(Col, Row)
                            ElseIf DS.Tables("Stock_A").Rows.Item(0).Item("Type2").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows.Item(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Sale11").ToString
                                Call Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                ElseIf (Col >= 7 And Col <= 14) And Users_Check(11) = False Then
                    If Users_EmpChk(94) = True And Col = 7 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > If(Users_CheckL(16), .Item(18, Row).Value, Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)) Then
                            MsgBox("الكمية المطلوبة أكثر من الكمية المتوفرة في المستودع", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Call Sum_Qty(Col, Row)
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' Here DefType, not the line's type, picks the minimum: true selects
                            ' Sale01 and false selects Sale11. The field's text is converted to
                            ' Boolean for the comparison.
                            If DS.Tables("Stock_A").Rows.Item(0).Item("DefType").ToString = True And Val(DS.Tables("Stock_A").Rows.Item(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Sale01").ToString
                                Call Sum_Qty(Col, Row)
                            ElseIf DS.Tables("Stock_A").Rows.Item(0).Item("DefType").ToString = False And Val(DS.Tables("Stock_A").Rows.Item(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("السعر الإفرادي المدخل أقل من السعر المسموح به", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Sale11").ToString
                                Call Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                Else
                    ' Every other column hands the raw text and the cell position to Check_Wafa.
                    Call Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                ' The date is stored as text in yyyy/MM/dd, the same format Ref writes for columns
                ' 16 and 17.
                .Item(Col, Row).Value = Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                Call Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
        End With
        ' Reset even when no editor was visible, ending the edit that Activation_Item started by
        ' setting it.
        bDoNotEdit = False
    End Sub
    '///////////////////////////////////////////////////////////////////////////////////
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True

        ' The cell being edited is kept in LastRow and LastCol; the MaxLength choices below read
        ' LastCol.
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim CR As DataGridViewCell = DG.CurrentCell
            Dim Rect As Rectangle = DG.GetCellDisplayRectangle(CR.ColumnIndex, CR.RowIndex, True)
            ' The combo's MaxLength is set per column and layout; a column not listed here keeps
            ' whatever MaxLength was last set.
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
            ' Left mirrors the cell across the grid's width. Example: DG.Left 10, DG.Width 600 and
            ' a cell 80 wide at Rect.Left 100 give 10 + 600 - 80 - 100 = 430, so the editor sits
            ' as far from the grid's right edge as the rectangle is from its left.
            ACombo1.Left = DG.Width - Rect.Width - Rect.Left + DG.Left
            ' Top is not mirrored: it is the rectangle's Top plus the grid's Top.
            ACombo1.Top = Rect.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
            '/////////////////////////////////////////////////////////////////
        ElseIf A = 2 Then
            Dim CR As DataGridViewCell = DG.CurrentCell
            Dim Rect As Rectangle = DG.GetCellDisplayRectangle(CR.ColumnIndex, CR.RowIndex, True)
            ' Text box limits are 20 for column 2, 50 for columns 3 and 15, 30 for column 4, and
            ' 12 for every other column, including the numeric ones.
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
            Text1.Left = DG.Width - Rect.Width - Rect.Left + DG.Left
            Text1.Top = Rect.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
            '/////////////////////////////////////////////////////////////////
        ElseIf A = 3 Then
            Dim CR As DataGridViewCell = DG.CurrentCell
            Dim Rect As Rectangle = DG.GetCellDisplayRectangle(CR.ColumnIndex, CR.RowIndex, True)
            ' The date picker gets no MaxLength but is positioned the same way as the other
            ' editors.
            TDate.Size = DG.CurrentCell.Size
            TDate.Left = DG.Width - Rect.Width - Rect.Left + DG.Left
            TDate.Top = Rect.Top + DG.Top
            TDate.BackColor = DG.CurrentCell.Style.BackColor
            TDate.ForeColor = DG.CurrentCell.Style.ForeColor
            TDate.Visible = True
            TDate.Focus()
        End If
    End Sub
    '///////////////////////////////////////////////////////////////////////////////////
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = True Then
            Dim FrmAL6 As New FrmALA6
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            i = FrmAL6.ShowDialog(Me)
            Dim J As Integer
            If i = 6 Then
                Row = DG.CurrentRow.Index
                ' Marked items arrive in Code order, with the SSP(1) condition added to the
                ' filter.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For J = 1 To DS.Tables("Stock_A").Rows.Count
                    ' Column 0 keeps an existing value; only an empty cell takes Users_Stock.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' DefType chooses which of the item's two type and serial pairs goes into
                        ' columns 9 and 4.
                        If DS.Tables("Stock_A").Rows.Item(J - 1).Item("DefType").ToString = True Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Color").ToString
                        ' Quantity becomes 1 only when the cell is empty or 0, so a quantity
                        ' already on the line survives a change of item.
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("NH").ToString
                        ' A non-zero Users_ACC_T_VAT replaces the item's own VAT on every line.
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("VAT").ToString
                        End If
                        ' Get_UPrice receives the code, SCode, the type just placed in column 9,
                        ' TSale, SolM and SMoney, so column 9 must be set before this line.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        ' Column 18 is filled only under Users_CheckL(16); otherwise PSetCellValue
                        ' calls Read_Balance itself.
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows.Item(J - 1).Item("DefType").ToString = True Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("NumType").ToString
                        ' In this layout, column 9 is column 7 times column 8 rounded to
                        ' Users_Digits places. For example, 3 and 12 give 36, and 2.5 and 0.333
                        ' with 2 digits give 0.83.
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("VAT").ToString
                        End If
                        ' In this layout the price lookup always uses Type1, whatever DefType
                        ' holds.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows.Item(J - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows.Item(J - 1).Item("NameE").ToString
                    ' Read_KG is given the item's position J - 1 in the loaded table.
                    DG.Item(20, Row).Value = Read_KG(DS, (J - 1), DG.Item(9, Row).Value)
                    Call Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    '//////////////////////////////////////////////////////
                    If J < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        ' The current cell keeps its column, so the next Sum_Qty call gets the
                        ' same column index.
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets the grid repaint between items while the loop runs on the UI
                    ' thread.
                    System.Windows.Forms.Application.DoEvents()
                Next
                DS.Clear()
            ElseIf i = 1 Then
                ' i now counts the picker rows visited.
                i = 0
                Row = DG.CurrentRow.Index
                For Each ROW1 As DataGridViewRow In FrmAL6.DG.SelectedRows
                    ' Each selected picker row is looked up by the Number in its column 0, which
                    ' goes into the SQL without quotes.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmAL6.DG.Item(0, ROW1.Index).Value, "Stock_A", DS)
                    ' The counter rises before the match check, so a selection with no Stock_A
                    ' match still counts but fills and inserts nothing.
                    i += 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("SGroup").ToString
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Code").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows.Item(0).Item("DefType").ToString = True Then
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Type1").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Serial1").ToString
                            Else
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Type2").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Serial2").ToString
                            End If
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Mensure").ToString
                            DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Color").ToString
                            If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NH").ToString
                            If Users_ACC_T_VAT <> 0 Then
                                DG.Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("VAT").ToString
                            End If
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                        Else
                            If DS.Tables("Stock_A").Rows.Item(0).Item("DefType").ToString = True Then
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Serial1").ToString
                            Else
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Serial2").ToString
                            End If
                            DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Mensure").ToString
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("Color").ToString
                            If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NumType").ToString
                            DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NH").ToString
                            If Users_ACC_T_VAT <> 0 Then
                                DG.Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("VAT").ToString
                            End If
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows.Item(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                        DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows.Item(0).Item("NameE").ToString
                        DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                        Call Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                        '//////////////////////////////////////////////////////
                        If i < FrmAL6.DG.SelectedRows.Count Then
                            Row = Row + 1
                            DG.Rows.Insert(Row)
                            DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        End If
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    ' Cleared after every selection, whether it matched or not.
                    DS.Clear()
                Next
            End If
            ' The picker is disposed only after its result and selected rows have been read; any
            ' other result writes nothing to the grid.
            FrmAL6.Dispose()
        End If
    End Sub
    '///////////////////////////////////////////////////////////////////////////////////
End Class
