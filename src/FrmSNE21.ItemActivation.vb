' Handles in-place editing of DG1 and fills its lines from an item picker. Activation_Item sets
' bDoNotEdit, records LastRow and LastCol, and lays either the ACombo1 combo or the Text1 box over
' the current cell. PSetCellValue later writes the editor's text back to a given cell, applies the
' stock and minimum-price checks, recalculates through Sum_Qty, hides the editor and clears
' bDoNotEdit. Activation_FrmAL6 opens FrmALE6 and copies each chosen stock item into consecutive
' rows, inserting rows as needed. All three follow Users_Check(11), which picks one of two column
' orders, and they share the DS DataSet.
Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Numeric columns are stored through Val, so a text such as 12abc stores 12 and abc stores 0.
    ''' Other text columns, and every combo value, are handed to Check_Wafa instead.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim bOk As Boolean, bLow1 As Boolean, bLow2 As Boolean
        With DG1
            If Text1.Visible = True Then
                ' In the Users_Check(11) layout the numeric columns are 8 and 10 to 14, and column
                ' 8 is the one checked against stock.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    ' When the stock option is on and Users_CheckL(0) is off, a quantity above the
                    ' balance in column 17 is refused. The box is reset to the cell's old value,
                    ' which is then written back unchanged.
                    If Users_EmpChk(94) = True And Col = 8 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(17, Row).Value Then
                            MsgBox("The required quantity is more than available in warehouse", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)
                    ' The line is recalculated before the price check reads column 12.
                    Sum_Qty(Col, Row)
                    ' The floor check covers only columns 10, 12 and 13. The item is looked up by
                    ' its code, with quotes doubled and the SSP(1) condition appended, and only
                    ' the first row found is used.
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        bOk = False : bOk = DS.Tables("Stock_A").Rows.Count > 0
                        If bOk Then

                            ' A floor applies only when the line's unit in column 9 equals the
                            ' item's Type1 or Type2. For example, with Type1 Box, Sale01 50 and an
                            ' entered price of 45, the price becomes 50 and the line is
                            ' recalculated.
                            bLow1 = False : bLow1 = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value)
                            bLow2 = False : bLow2 = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value)
                            If bLow1 Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
                                Sum_Qty(Col, Row)
                            ElseIf bLow2 Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        ' DS.Clear empties every table in the shared DataSet, not just Stock_A.
                        DS.Clear()
                    End If
                ElseIf (Col >= 7 And Col <= 14) And Users_Check(11) = False Then
                    If Users_EmpChk(94) = True And Col = 7 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(17, Row).Value Then
                            MsgBox("The required quantity is more than available in warehouse", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        bOk = False : bOk = DS.Tables("Stock_A").Rows.Count > 0
                        If bOk Then

                            ' Here the item's DefType picks the floor: Sale01 when it reads True,
                            ' and Sale11 otherwise, whatever unit the line uses.
                            bLow1 = False : bLow1 = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value)
                            bLow2 = False : bLow2 = DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = False And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value)
                            If bLow1 Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString
                                Sum_Qty(Col, Row)
                            ElseIf bLow2 Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString
                                Sum_Qty(Col, Row)
                            End If

                        End If
                        DS.Clear()
                    End If
                Else
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf ACombo1.Visible = True Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' Ends the edit that Activation_Item began, whichever editor was open.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' A = 1 opens the combo and A = 2 the text box. Any other value only sets bDoNotEdit and
    ''' records the current cell in LastRow and LastCol.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG1.CurrentCell.RowIndex
        LastCol = DG1.CurrentCell.ColumnIndex

        If A = 1 Then
            With DG1.CurrentCell
                ' The cell rectangle is relative to the grid, so DG1's Left and Top are added. The
                ' editor lines up with the cell only when it sits in the same container as DG1.
                Dim rect As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)

                ' Combo length limits depend on the column and the layout; a column not listed
                ' keeps the limit last set.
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

                ACombo1.Size = DG1.CurrentCell.Size
                ACombo1.Left = rect.Left + DG1.Left
                ACombo1.Top = rect.Top + DG1.Top
                ACombo1.BackColor = DG1.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG1.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With DG1.CurrentCell
                Dim rect As Rectangle = DG1.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' The text box allows 20 characters for the code, 50 for the name and note, 30 for
                ' column 4, and 12 for any other column.
                If LastCol = 2 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 4 Then
                    Text1.MaxLength = 30
                Else
                    Text1.MaxLength = 12
                End If

                Text1.Size = DG1.CurrentCell.Size
                Text1.Left = rect.Left + DG1.Left
                Text1.Top = rect.Top + DG1.Top
                Text1.BackColor = DG1.CurrentCell.Style.BackColor
                Text1.ForeColor = DG1.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Runs only when Users_CheckL(11) is on, and stores the three texts in tCode, tName and tGroup
    ''' before the dialog opens. A Yes result (6) loads every item marked SSelect = 'X', while an OK
    ''' result (1) loads the rows selected in the dialog's grid. Filling always starts at DG1's
    ''' current row, whatever Row was passed.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = True Then
            Dim FrmAL6 As New FrmALE6
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup

            i = FrmAL6.ShowDialog(Me)
            If i = 6 Then
                Row = DG1.CurrentRow.Index
                ' Items are read in Code order. I1 counts from 1, so table row I1 - 1 fills the
                ' current grid row.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For I1 As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    ' An empty store cell takes Users_Stock; a store already set is kept.
                    If DG1.Item(0, Row).Value = "" Then
                        DG1.Item(0, Row).Value = Users_Stock
                    End If
                    DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("SGroup").ToString
                    DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Code").ToString
                    DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' DefType picks Type1 with Serial1 or Type2 with Serial2 for the unit in
                        ' column 9 and for column 4.
                        If DS.Tables("Stock_A").Rows(I1 - 1).Item("DefType").ToString = True Then
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Type1").ToString
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Serial1").ToString
                        Else
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Type2").ToString
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Serial2").ToString
                        End If
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Mensure").ToString
                        DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Color").ToString
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("NH").ToString
                        ' A nonzero Users_ACC_T_VAT replaces the item's own VAT rate.
                        If Not Users_ACC_T_VAT = 0 Then
                            DG1.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("VAT").ToString
                        End If
                        ' The price comes from Get_UPrice for this code, SCode, unit and the
                        ' form's sale, currency and rate fields. The balance comes from
                        ' Read_Balance for the store, Mensure, Color and unit.
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay)
                    Else
                        If DS.Tables("Stock_A").Rows(I1 - 1).Item("DefType").ToString = True Then
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Serial1").ToString
                        Else
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Serial2").ToString
                        End If
                        DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Mensure").ToString
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("Color").ToString
                        ' In this layout column 9 is column 7 times NumType, rounded to
                        ' Users_Digits, so 3 times 12 gives 36. The price lookup here always
                        ' passes Type1, not a chosen unit.
                        DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("NumType").ToString
                        DG1.Item(9, Row).Value = Math.Round(Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value), Users_Digits)
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then
                            DG1.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("VAT").ToString
                        End If
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(I1 - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay)
                    End If
                    DG1.Item(16, Row).Value = DS.Tables("Stock_A").Rows(I1 - 1).Item("NameE").ToString
                    ' Read_KG receives the table and this row index along with the line's unit.
                    DG1.Item(18, Row).Value = Read_KG(DS, I1 - 1, DG1.Item(9, Row).Value)

                    ' Each line is recalculated as soon as it is filled, using the current cell's
                    ' column.
                    Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)

                    ' For every item but the last, a row is inserted below and made current. This
                    ' way the items fill consecutive rows and push the existing lines down.
                    If I1 < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG1.Rows.Insert(Row)
                        DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                    End If
                    ' Lets the form repaint between items.
                    Application.DoEvents()
                Next
                DS.Clear()
            ElseIf i = 1 Then
                ' i is reused as a count of processed selections. It also rises when a Number
                ' finds no stock row, and such a selection fills nothing.
                i = 0
                Row = DG1.CurrentRow.Index
                For Each DR As DataGridViewRow In FrmAL6.DG.SelectedRows
                    ' Each selected dialog row is looked up by the Number in its column 0, and
                    ' only row 0 of the result is used.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmAL6.DG.Item(0, DR.Index).Value, "Stock_A", DS)
                    i = i + 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG1.Item(0, Row).Value = "" Then
                            DG1.Item(0, Row).Value = Users_Stock
                        End If
                        DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                                DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then
                                DG1.Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            End If
                            DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay)
                        Else
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                                DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                            DG1.Item(9, Row).Value = Math.Round(Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value), Users_Digits)
                            DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then
                                DG1.Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            End If
                            DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay)
                        End If
                        DG1.Item(16, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        DG1.Item(18, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                        Sum_Qty(DG1.CurrentCell.ColumnIndex, Row)
                        ' Another row is inserted only while the count is below the number of
                        ' selected rows.
                        If i < FrmAL6.DG.SelectedRows.Count Then
                            Row = Row + 1
                            DG1.Rows.Insert(Row)
                            DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    ' Clearing DS after each lookup keeps the next selection from reading this
                    ' item's row.
                    DS.Clear()
                Next DR
            End If
            ' The dialog is disposed only after its SelectedRows have been read.
            FrmAL6.Dispose()
        End If
    End Sub

End Class
