' Fills lines of one of three item grids, DG1, DG2 or DG3 (chosen by Index 1, 2 or 3), with stock
' records picked in a FrmALE6 dialog, and only when Users_CheckL(11) is true. A Yes result loads
' every Stock_A row matching the SSelect filter plus the SSP(1) text and writes them from the
' grid's current row downward. An OK result looks up only the rows the user selected in the
' dialog's DG, one Number at a time. Each written line gets group, code, name, serial, measure,
' colour, a default quantity and a Get_UPrice price, in a column layout set by Users_Check(11),
' then Sum_Qty runs and a blank row is inserted below while items remain. The method relies on DS,
' i, tCode, tName and tGroup, which are declared outside it.
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index picks the grid, and ttCode, ttName and ttGroup are copied into tCode, tName and tGroup
    ''' before the dialog opens. For Index 1 to 3, both dialog branches overwrite the Row argument
    ''' with the grid's current row before anything is written, so the caller's value is only a
    ''' placeholder.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal Index As Integer, ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        ' Any runtime error skips only the failing statement and execution continues with the next
        ' one, so a failed lookup or cell access does not end the method.
        On Error Resume Next
        ' When Users_CheckL(11) is false, no dialog is shown and no grid is touched.
        If Users_CheckL(11) = True Then
            Dim ff As New FrmALE6
            ' These values are set before ShowDialog, so they are already in place while the modal
            ' dialog runs.
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' ShowDialog blocks until FrmALE6 closes, and its DialogResult is kept in i, which the
            ' OK branch later reuses as a counter.
            i = ff.ShowDialog
            ' Yes loads a whole filtered list, and OK (value 1, tested below) loads only the
            ' selected dialog rows. Any other result writes nothing; the dialog is just disposed.
            If i = Windows.Forms.DialogResult.Yes Then
                If Index = 1 Then
                    ' Writing starts at the row that has focus in the target grid, not at the Row
                    ' argument.
                    Row = DG1.CurrentRow.Index
                ElseIf Index = 2 Then
                    Row = DG2.CurrentRow.Index
                ElseIf Index = 3 Then
                    Row = DG3.CurrentRow.Index
                End If
                ' SSP(1) is concatenated straight into the WHERE clause ahead of ORDER BY, so it
                ' must be empty or SQL text that continues the condition. Ordering by Code fixes
                ' the order in which lines are written.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                ' a runs from 1 to the row count, so Rows(a - 1) is the current record and a =
                ' Count marks the last one. With no matching rows the body never runs and the grid
                ' is left unchanged.
                For a As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    If Index = 1 Then
                        ' Column 0 keeps any value already on the line, and Users_Stock is written
                        ' only into an empty cell.
                        If DG1.Item(0, Row).Value = "" Then
                            DG1.Item(0, Row).Value = Users_Stock
                        End If
                        ' Columns 1 to 3 are the same in both layouts. Column 2 (Code) is also the
                        ' cell the clean-up after the OK loop tests for emptiness.
                        DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("SGroup").ToString
                        DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Code").ToString
                        DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("NameA").ToString
                        ' There are two column layouts. When Users_Check(11) is true, column 9
                        ' holds the type, column 8 the quantity, and column 5 is left untouched.
                        ' Otherwise column 7 is the quantity, column 8 is NumType, and column 9 is
                        ' their product.
                        If Users_Check(11) = True Then
                            ' The DefType text is converted to Boolean by late conversion, so a
                            ' value such as True selects Type1 and Serial1, and False selects
                            ' Type2 and Serial2.
                            If DS.Tables("Stock_A").Rows(a - 1).Item("DefType").ToString Then
                                DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Type1").ToString
                                DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial1").ToString
                            Else
                                DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Type2").ToString
                                DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial2").ToString
                            End If
                            DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Mensure").ToString
                            DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Color").ToString
                            ' The quantity defaults to 1 only when Val reads the cell as 0, which
                            ' includes an empty cell. A quantity already typed on the line is
                            ' kept.
                            If Val(DG1.Item(8, Row).Value) = 0 Then
                                DG1.Item(8, Row).Value = 1
                            End If
                            ' The price lookup reads the code and type just written to this row
                            ' plus TSale.Text, Users_SolM and Users_Money, so columns 2 and 9 must
                            ' be filled before this call.
                            DG1.Item(10, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, "", DG1.Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            If DS.Tables("Stock_A").Rows(a - 1).Item("DefType").ToString Then
                                DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial1").ToString
                            Else
                                DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial2").ToString
                            End If
                            DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Mensure").ToString
                            DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Color").ToString
                            ' Same quantity default as the other layout, but in column 7 here.
                            If Val(DG1.Item(7, Row).Value) = 0 Then
                                DG1.Item(7, Row).Value = 1
                            End If
                            ' NumType is overwritten from the record every time, unlike the
                            ' quantity, which survives if already set.
                            DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("NumType").ToString
                            ' For example, an empty column 7 becomes 1, and a NumType of 12 gives
                            ' column 9 = 1 * 12 = 12. With a typed quantity of 3 the result is 36.
                            DG1.Item(9, Row).Value = Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value)
                            ' In this layout the price always uses Type1, whatever DefType chose
                            ' for the serial.
                            DG1.Item(10, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(a - 1).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        ' Sum_Qty runs once per written line, with the focused column index,
                        ' before the cursor moves to a new row.
                        Sum_Qty(Index, DG1.CurrentCell.ColumnIndex, Row)
                        ' For example, starting at row 4 with three records, rows 5 and 6 are
                        ' inserted and rows 4, 5 and 6 are filled. No row is inserted after the
                        ' last record, so no blank line is left. Inserting, rather than moving
                        ' down, pushes existing lines below instead of overwriting them.
                        If a < DS.Tables("Stock_A").Rows.Count Then
                            Row += 1
                            DG1.Rows.Insert(Row)
                            ' Moving CurrentCell to the new row in the same column keeps
                            ' CurrentCell.ColumnIndex unchanged for the next Sum_Qty call and the
                            ' next move.
                            DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        End If
                    ElseIf Index = 2 Then
                        ' Same steps as the DG1 block, applied to DG2 with identical column
                        ' positions in both layouts.
                        If DG2.Item(0, Row).Value = "" Then
                            DG2.Item(0, Row).Value = Users_Stock
                        End If
                        DG2.Item(1, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("SGroup").ToString
                        DG2.Item(2, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Code").ToString
                        DG2.Item(3, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(a - 1).Item("DefType").ToString Then
                                DG2.Item(9, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Type1").ToString
                                DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial1").ToString
                            Else
                                DG2.Item(9, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Type2").ToString
                                DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial2").ToString
                            End If
                            DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Mensure").ToString
                            DG2.Item(7, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Color").ToString
                            If Val(DG2.Item(8, Row).Value) = 0 Then
                                DG2.Item(8, Row).Value = 1
                            End If
                            DG2.Item(10, Row).Value = Get_UPrice(DG2.Item(2, Row).Value, "", DG2.Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            If DS.Tables("Stock_A").Rows(a - 1).Item("DefType").ToString Then
                                DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial1").ToString
                            Else
                                DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial2").ToString
                            End If
                            DG2.Item(5, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Mensure").ToString
                            DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Color").ToString
                            If Val(DG2.Item(7, Row).Value) = 0 Then
                                DG2.Item(7, Row).Value = 1
                            End If
                            DG2.Item(8, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("NumType").ToString
                            DG2.Item(9, Row).Value = Val(DG2.Item(7, Row).Value) * Val(DG2.Item(8, Row).Value)
                            DG2.Item(10, Row).Value = Get_UPrice(DG2.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(a - 1).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, DG2.CurrentCell.ColumnIndex, Row)
                        If a < DS.Tables("Stock_A").Rows.Count Then
                            Row += 1
                            DG2.Rows.Insert(Row)
                            DG2.CurrentCell = DG2.Rows(Row).Cells(DG2.CurrentCell.ColumnIndex)
                        End If
                    ElseIf Index = 3 Then
                        ' Same steps again, applied to DG3.
                        If DG3.Item(0, Row).Value = "" Then
                            DG3.Item(0, Row).Value = Users_Stock
                        End If
                        DG3.Item(1, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("SGroup").ToString
                        DG3.Item(2, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Code").ToString
                        DG3.Item(3, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(a - 1).Item("DefType").ToString Then
                                DG3.Item(9, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Type1").ToString
                                DG3.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial1").ToString
                            Else
                                DG3.Item(9, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Type2").ToString
                                DG3.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial2").ToString
                            End If
                            DG3.Item(6, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Mensure").ToString
                            DG3.Item(7, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Color").ToString
                            If Val(DG3.Item(8, Row).Value) = 0 Then
                                DG3.Item(8, Row).Value = 1
                            End If
                            DG3.Item(10, Row).Value = Get_UPrice(DG3.Item(2, Row).Value, "", DG3.Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            If DS.Tables("Stock_A").Rows(a - 1).Item("DefType").ToString Then
                                DG3.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial1").ToString
                            Else
                                DG3.Item(4, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Serial2").ToString
                            End If
                            DG3.Item(5, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Mensure").ToString
                            DG3.Item(6, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("Color").ToString
                            If Val(DG3.Item(7, Row).Value) = 0 Then
                                DG3.Item(7, Row).Value = 1
                            End If
                            DG3.Item(8, Row).Value = DS.Tables("Stock_A").Rows(a - 1).Item("NumType").ToString
                            DG3.Item(9, Row).Value = Val(DG3.Item(7, Row).Value) * Val(DG3.Item(8, Row).Value)
                            DG3.Item(10, Row).Value = Get_UPrice(DG3.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(a - 1).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, DG3.CurrentCell.ColumnIndex, Row)
                        If a < DS.Tables("Stock_A").Rows.Count Then
                            Row += 1
                            DG3.Rows.Insert(Row)
                            DG3.CurrentCell = DG3.Rows(Row).Cells(DG3.CurrentCell.ColumnIndex)
                        End If
                    End If
                    ' DoEvents lets the window repaint and handle pending messages between
                    ' records, so a long list keeps the form responsive while the loop runs.
                    Application.DoEvents()
                Next
                ' DS is emptied once all records are written, so the next use of the shared data
                ' set starts without these rows.
                DS.Clear()
            ElseIf i = 1 Then
                ' i held the dialog result. From here it counts processed selections, including
                ' ones without a stock row, and is compared with SelectedRows.Count to decide
                ' whether another line is inserted.
                i = 0
                If Index = 1 Then
                    Row = DG1.CurrentRow.Index
                ElseIf Index = 2 Then
                    Row = DG2.CurrentRow.Index
                ElseIf Index = 3 Then
                    Row = DG3.CurrentRow.Index
                End If
                ' FirstRow records where writing began, so the clean-up after the loop never
                ' removes the row that was current before the dialog opened.
                Dim FirstRow As Integer = Row
                For Each DgvR As DataGridViewRow In ff.DG.SelectedRows
                    ' The Number comes from column 0 of the dialog's grid and is concatenated
                    ' unquoted, so it is compared as a numeric value.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & ff.DG.Item(0, DgvR.Index).Value, "Stock_A", DS)
                    i += 1
                    ' A Number with no stock row writes nothing but is still counted by i. If it
                    ' is the last selection, the row inserted for it after the previous item is
                    ' removed below. If it is in the middle, the next item fills that same row.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If Index = 1 Then
                            If DG1.Item(0, Row).Value = "" Then
                                DG1.Item(0, Row).Value = Users_Stock
                            End If
                            ' Only Rows(0) is read, because each lookup is for a single Number. DS
                            ' is cleared after every selection, so this row belongs to the current
                            ' lookup.
                            DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            ' Same two layouts and the same DefType choice as in the Yes branch.
                            If Users_Check(11) = True Then
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                    DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                    DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(DG1.Item(8, Row).Value) = 0 Then
                                    DG1.Item(8, Row).Value = 1
                                End If
                                DG1.Item(10, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, "", DG1.Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                            Else
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(DG1.Item(7, Row).Value) = 0 Then
                                    DG1.Item(7, Row).Value = 1
                                End If
                                DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                                DG1.Item(9, Row).Value = Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value)
                                DG1.Item(10, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                            End If
                            Sum_Qty(Index, DG1.CurrentCell.ColumnIndex, Row)
                            ' Unlike the Yes branch, this test uses the selection counter i. A
                            ' blank row follows every written item except the one written for the
                            ' last selection.
                            If i < ff.DG.SelectedRows.Count Then
                                Row += 1
                                DG1.Rows.Insert(Row)
                                DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                            End If
                        ElseIf Index = 2 Then
                            ' DG2 copy of the DG1 steps above, with the same columns.
                            If DG2.Item(0, Row).Value = "" Then
                                DG2.Item(0, Row).Value = Users_Stock
                            End If
                            DG2.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            DG2.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            DG2.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            If Users_Check(11) = True Then
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    DG2.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                    DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    DG2.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                    DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                DG2.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(DG2.Item(8, Row).Value) = 0 Then
                                    DG2.Item(8, Row).Value = 1
                                End If
                                DG2.Item(10, Row).Value = Get_UPrice(DG2.Item(2, Row).Value, "", DG2.Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                            Else
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    DG2.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                DG2.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                DG2.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(DG2.Item(7, Row).Value) = 0 Then
                                    DG2.Item(7, Row).Value = 1
                                End If
                                DG2.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                                DG2.Item(9, Row).Value = Val(DG2.Item(7, Row).Value) * Val(DG2.Item(8, Row).Value)
                                DG2.Item(10, Row).Value = Get_UPrice(DG2.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                            End If
                            Sum_Qty(Index, DG2.CurrentCell.ColumnIndex, Row)
                            If i < ff.DG.SelectedRows.Count Then
                                Row += 1
                                DG2.Rows.Insert(Row)
                                DG2.CurrentCell = DG2.Rows(Row).Cells(DG2.CurrentCell.ColumnIndex)
                            End If
                        ElseIf Index = 3 Then
                            ' DG3 copy of the same steps.
                            If DG3.Item(0, Row).Value = "" Then
                                DG3.Item(0, Row).Value = Users_Stock
                            End If
                            DG3.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            DG3.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            DG3.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            If Users_Check(11) = True Then
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    DG3.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                    DG3.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    DG3.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                    DG3.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                DG3.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                DG3.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(DG3.Item(8, Row).Value) = 0 Then
                                    DG3.Item(8, Row).Value = 1
                                End If
                                DG3.Item(10, Row).Value = Get_UPrice(DG3.Item(2, Row).Value, "", DG3.Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                            Else
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    DG3.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    DG3.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                DG3.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                DG3.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(DG3.Item(7, Row).Value) = 0 Then
                                    DG3.Item(7, Row).Value = 1
                                End If
                                DG3.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                                DG3.Item(9, Row).Value = Val(DG3.Item(7, Row).Value) * Val(DG3.Item(8, Row).Value)
                                DG3.Item(10, Row).Value = Get_UPrice(DG3.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                            End If
                            Sum_Qty(Index, DG3.CurrentCell.ColumnIndex, Row)
                            If i < ff.DG.SelectedRows.Count Then
                                Row += 1
                                DG3.Rows.Insert(Row)
                                DG3.CurrentCell = DG3.Rows(Row).Cells(DG3.CurrentCell.ColumnIndex)
                            End If
                        End If
                        ' DoEvents runs only for selections that found a stock row.
                        Application.DoEvents()
                    End If
                    ' DS is cleared after every selection, found or not, so the next lookup's
                    ' Rows(0) cannot be a leftover row.
                    DS.Clear()
                Next
                ' For example, starting at row 4 with three selections where only the third has no
                ' stock row: rows 4 and 5 are filled, and row 6 is inserted and stays blank. Row =
                ' 6 > 4 and its Code is empty, so row 6 is removed. A single unmatched selection
                ' leaves Row equal to FirstRow, so the original row is kept.
                If Index = 1 AndAlso Row > FirstRow AndAlso DG1.Item(2, Row).Value = "" Then DG1.Rows.RemoveAt(Row)
                If Index = 2 AndAlso Row > FirstRow AndAlso DG2.Item(2, Row).Value = "" Then DG2.Rows.RemoveAt(Row)
                If Index = 3 AndAlso Row > FirstRow AndAlso DG3.Item(2, Row).Value = "" Then DG3.Rows.RemoveAt(Row)
            End If
            ' The dialog is disposed for every result, and only after the OK branch has finished
            ' reading ff.DG.
            ff.Dispose()
        End If
    End Sub
End Class
