' Edits the item grid DG in place through overlay controls and fills grid rows from stock records
' chosen in FrmALE6. Activation_Item saves LastRow and LastCol, sets bDoNotEdit, and places Text1,
' ACombo1 or TDate over the current cell. PSetCellValue later writes the visible overlay's value
' back, checks the quantity against the balance and the unit price against the minimum sale
' prices, and clears bDoNotEdit. Activation_FrmAL6 shows the picker and, depending on its result,
' fills one or more consecutive rows, inserting rows between them and recalculating each through
' Sum_Qty.
Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits the visible overlay into cell (Col, Row). The overlays are tested in the order
    ''' Text1, TDate, ACombo1, and only the first visible one is written.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' Users_Check(11) switches between two column layouts. With it set, the quantity
                ' is column 8 and the unit is column 9. Without it, the quantity is column 7.
                ' Numeric columns are stored through Val and all other columns go through
                ' Check_Evdario.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    ' The quantity check runs only when Users_EmpChk(94) is set and
                    ' Users_CheckL(0) is not. Column 18 holds the balance that Read_Balance
                    ' filled. For example, with a balance of 5 and 8 typed, the message appears
                    ' and Text1 reverts to the cell's old value, which is then stored.
                    If Users_EmpChk(94) = True And Col = 8 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(18, Row).Value Then
                            MsgBox("The required quantity is more than available in warehouse", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    ' Val keeps the leading number and yields 0 for text that has none: "12abc"
                    ' stores 12 and "abc" stores 0.
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)

                    ' The price floor applies only with Users_Check(18) set and only to columns
                    ' 10, 12 or 13. The item code has its single quotes doubled so the SQL literal
                    ' stays intact, and SSP(1) adds a further condition.
                    If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, Row).Value), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' In this order the row's unit in column 9 decides the floor: a match
                            ' with Type1 uses Sale01 and a match with Type2 uses Sale11. For
                            ' example, Type1 "Box" with Sale01 10 and a price of 8 resets the
                            ' price to 10 and recalculates. A unit that matches neither is not
                            ' checked.
                            If DS.Tables("Stock_A").Rows(0)("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0)("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0)("Sale01").ToString
                                Sum_Qty(Col, Row)
                            ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0)("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0)("Sale11").ToString
                                Sum_Qty(Col, Row)
                            End If
                        End If
                        ' Empties every table in DS, not just Stock_A.
                        DS.Clear()
                    End If
                Else
                    ' In the other order, columns 7 to 14 are numeric and the quantity is column
                    ' 7.
                    If Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                        If Users_EmpChk(94) = True And Col = 7 And Users_CheckL(0) = False Then
                            If Val(Text1.Text) > .Item(18, Row).Value Then
                                MsgBox("The required quantity is more than available in warehouse", MsgBoxStyle.Exclamation, STitle)
                                Text1.Text = .Item(Col, Row).Value
                            End If
                        End If
                        .Item(Col, Row).Value = Val(Text1.Text)
                        Sum_Qty(Col, Row)

                        If Users_Check(18) = True And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, Row).Value), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                            If DS.Tables("Stock_A").Rows.Count > 0 Then
                                ' The DefType text is compared with a Boolean, so "True" selects
                                ' the Sale01 floor and "False" selects Sale11. The unit column is
                                ' not consulted here.
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True And Val(DS.Tables("Stock_A").Rows(0)("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                    MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                    .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0)("Sale01").ToString
                                    Sum_Qty(Col, Row)
                                ElseIf DS.Tables("Stock_A").Rows(0)("DefType").ToString = False And Val(DS.Tables("Stock_A").Rows(0)("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                    MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                    .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0)("Sale11").ToString
                                    Sum_Qty(Col, Row)
                                End If
                            End If
                            DS.Clear()
                        End If
                    Else
                        Call Check_Evdario(Text1.Text, Col, Row)
                    End If
                End If
                ' The text overlay is hidden after its value has been committed.
                Text1.Visible = False

            ElseIf TDate.Visible = True Then
                ' Dates are stored as dd/MM/yyyy text, the same format Ref writes.
                .Item(Col, Row).Value = Format(TDate.Value, "dd/MM/yyyy")
                TDate.Visible = False

            ElseIf ACombo1.Visible = True Then
                Call Check_Evdario(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' Cleared whichever overlay was committed, undoing the flag that Activation_Item set.
            bDoNotEdit = False
        End With
    End Sub

    '1:Combo || 2:Text || 3:Date
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        ' Stays True until PSetCellValue commits the overlay.
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                ' The rectangle is relative to the grid, so adding DG.Left and DG.Top places the
                ' overlay in the grid's container. For example, a cell at (120, 44) in a grid at
                ' (10, 200) puts the overlay at (130, 244).
                Dim r As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Columns not matched below keep whatever MaxLength the combo had from its
                ' previous use.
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
                ACombo1.Left = r.Left + DG.Left
                ACombo1.Top = r.Top + DG.Top
                ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With

        ElseIf A = 2 Then
            With DG.CurrentCell
                Dim r As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 2 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 4 Then
                    Text1.MaxLength = 30
                Else
                    ' Any other column gets a 12-character limit; these include the numeric
                    ' columns.
                    Text1.MaxLength = 12
                End If
                Text1.Size = DG.CurrentCell.Size
                Text1.Left = r.Left + DG.Left
                Text1.Top = r.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With

        ElseIf A = 3 Then
            With DG.CurrentCell
                Dim r As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                TDate.Size = DG.CurrentCell.Size
                TDate.Left = r.Left + DG.Left
                TDate.Top = r.Top + DG.Top
                TDate.BackColor = DG.CurrentCell.Style.BackColor
                TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                TDate.Visible = True
                TDate.Focus()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless Users_CheckL(11) is set.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = False Then Exit Sub
        Dim FrmAccNbr As New FrmALE6

        ' These fields are set before the dialog opens, so they are in place while it runs.
        tCode = ttCode
        tName = ttName
        tGroup = ttGroup

        ' ShowDialog returns a DialogResult. Here 6 is Yes, which loads every record marked with
        ' SSelect 'X', and 1 is OK, which loads the rows selected in the dialog's grid.
        i = FrmAccNbr.ShowDialog(Me)
        If i = 6 Then
            ' The Row argument is replaced by the grid's current row.
            Row = DG.CurrentRow.Index
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)

            For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                ' The stock column is defaulted to Users_Stock only when it is empty.
                If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("SGroup").ToString
                DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Code").ToString
                DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("NameA").ToString
                If Users_Check(11) = True Then
                    ' DefType chooses between Type1 with Serial1 and Type2 with Serial2.
                    If DS.Tables("Stock_A").Rows(n - 1)("DefType").ToString = True Then
                        DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Type1").ToString
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Serial1").ToString
                    Else
                        DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Type2").ToString
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Serial2").ToString
                    End If
                    DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Mensure").ToString
                    DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Color").ToString
                    ' An empty or zero quantity becomes 1.
                    If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                    DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("NH").ToString
                    ' A nonzero Users_ACC_T_VAT overrides the item's own VAT.
                    If Not Users_ACC_T_VAT = 0 Then
                        DG.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("VAT").ToString
                    End If
                    DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then
                        DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                    End If
                Else
                    If DS.Tables("Stock_A").Rows(n - 1)("DefType").ToString = True Then
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Serial1").ToString
                    Else
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Serial2").ToString
                    End If
                    DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Mensure").ToString
                    DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("Color").ToString
                    If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                    ' NumType goes into column 8, and column 9 is quantity times NumType rounded
                    ' to Users_Digits. For example, quantity 3, NumType 12 and 2 digits give 36.
                    DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("NumType").ToString

                    DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                    DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("NH").ToString
                    If Not Users_ACC_T_VAT = 0 Then
                        DG.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("VAT").ToString
                    End If
                    ' In this order the price lookup always uses Type1, whatever DefType says.
                    DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(n - 1)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then
                        DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
                DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1)("NameE").ToString
                DG.Item(20, Row).Value = Read_KG(DS, n - 1, DG.Item(9, Row).Value)
                ' Recalculates the row using the current column index.
                Sum_Qty(DG.CurrentCell.ColumnIndex, Row)

                ' A new row is inserted after each record except the last, and the current cell
                ' follows it. For example, three records starting at row 4 fill rows 4, 5 and 6
                ' with two insertions.
                If (n < DS.Tables("Stock_A").Rows.Count) Then
                    Row = Row + 1
                    DG.Rows.Insert(Row)
                    DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                End If
                ' Lets the grid repaint between records.
                Application.DoEvents()
            Next
            DS.Clear()

        ElseIf i = 1 Then
            ' i is reused to count processed selections, which decides when to stop inserting
            ' rows.
            i = 0 'Reset Value
            Row = DG.CurrentRow.Index
            For Each DRow As DataGridViewRow In FrmAccNbr.DG.SelectedRows
                ' Each selected dialog row supplies a Number from its column 0, converted through
                ' Val.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & Val(Convert.ToString(FrmAccNbr.DG.Item(0, DRow.Index).Value)), "Stock_A", DS)
                ' The count rises before the lookup, so a selection with no matching record still
                ' counts and gets no row of its own.
                i += 1
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' DefType chooses Type1 with Serial1 or Type2 with Serial2, the same as in
                        ' the Yes branch.
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then
                            DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                        End If
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString

                        ' Column 9 is again quantity times NumType, rounded to Users_Digits.
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then
                            DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    ' An insertion happens only while selections remain, so no empty row is left
                    ' after the last one.
                    If (i < FrmAccNbr.DG.SelectedRows.Count) Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    Application.DoEvents()
                End If
                ' DS is emptied after each selection, so the next lookup reads only its own
                ' record.
                DS.Clear()
            Next
        End If
    End Sub
End Class
