' Fills rows of one of three item grids on this form from stock records the user picks in a
' FrmALA6 list dialog. Activation_FrmAL6 shows the dialog and, depending on how it closed, either
' loads every Stock_A record marked with SSelect = 'X' or looks up each row highlighted in the
' dialog's own grid. Each record goes into the grid's current row and then into newly inserted
' rows below it. The column layout depends on Users_Check(11), the price comes from Get_UPrice,
' and Sum_Qty runs once per filled row. The dataset DS and the variable i are reused by both
' paths, and DS is cleared after each use.
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index picks the target grid (1 = DG1, 2 = DG2, 3 = DG3), and ttCode, ttName and ttGroup are
    ''' handed on before the picker opens. Row is a ByVal parameter that both branches overwrite
    ''' with the chosen grid's current row, so the caller's own variable never changes.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal Index As Integer, ByVal ttCode As String, ByVal ttName As String _
                               , ByVal ttGroup As String, ByVal Row As Int32)
        ' With Resume Next, a runtime error on any line does not end the routine; execution
        ' continues at the following statement, so a row can be left partly filled while the loop
        ' goes on.
        On Error Resume Next
        ' When Users_CheckL(11) is not True, the dialog is never created and no grid is touched.
        If Users_CheckL(11) = True Then
            Dim MyFrmList As New FrmALA6
            ' These three values are assigned before ShowDialog, so anything that reads them while
            ' the dialog is open sees the arguments of this call.
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' ShowDialog returns a DialogResult, stored here as an integer: 6 is Yes and 1 is OK.
            ' Any other result, such as Cancel, skips both branches and only disposes the dialog.
            i = MyFrmList.ShowDialog(Me)
            If i = 6 Then
                ' Here Index 1 reads DG1, Index 2 reads DG2, and any other value reads DG3. The
                ' fill blocks below, however, run only for exactly 1, 2 or 3.
                If Index = 1 Then
                    Row = DG1.CurrentRow.Index
                ElseIf Index = 2 Then
                    Row = DG2.CurrentRow.Index
                Else
                    Row = DG3.CurrentRow.Index
                End If
                ' Loads every record flagged with SSelect = 'X', narrowed further by whatever
                ' SSP(1) appends to the condition. Ordering by Code makes the records land in the
                ' grid in code order.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" _
                                & SSP(1) & " Order By [Code]", "Stock_A", DS)
                ' i is reused here as a 1-based counter, which is why each record is read as
                ' Rows(i - 1). If the query returns no rows, the loop body never runs and the grid
                ' is left unchanged.
                For i = 1 To DS.Tables("Stock_A").Rows.Count
                    If Index = 1 Then
                        ' A blank first cell, including one on a freshly inserted row, gets
                        ' Users_Stock as its default. A value already in that cell is kept.
                        If DG1(0, Row).Value = "" Then
                            DG1(0, Row).Value = Users_Stock
                        End If
                        ' Group, code and name always go to columns 1 to 3. Only the columns from
                        ' 4 onward differ between the two layouts below.
                        DG1(1, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("SGroup").ToString
                        DG1(2, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Code").ToString
                        DG1(3, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("NameA").ToString
                        ' When Users_Check(11) is True, column 9 holds the type and column 8 is
                        ' left to the user. Otherwise columns 5 to 9 hold measure, color, column
                        ' 7, NumType and a computed product.
                        If Users_Check(11) = True Then
                            ' The DefType text is converted implicitly to Boolean. True selects
                            ' Type1 and Serial1; False selects Type2 and Serial2, and the serial
                            ' and the type always come from the same pair.
                            If DS.Tables("Stock_A").Rows(i - 1)("DefType").ToString Then
                                DG1(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Type1").ToString
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial1").ToString
                            Else
                                DG1(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Type2").ToString
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial2").ToString
                            End If
                            DG1(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Mensure").ToString
                            DG1(7, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Color").ToString
                            ' Val of a blank or non-numeric cell is 0, so such a cell becomes 1. A
                            ' nonzero number already typed in column 8 survives a re-pick.
                            If Val(DG1(8, Row).Value) = 0 Then DG1(8, Row).Value = 1
                            ' The price lookup gets the item code from column 2 and the type just
                            ' written to column 9, so the DefType choice above also decides which
                            ' type is priced.
                            DG1(10, Row).Value = Get_UPrice(DG1(2, Row).Value, "", DG1(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            ' This layout has no type column. DefType still decides which serial
                            ' goes to column 4.
                            If DS.Tables("Stock_A").Rows(i - 1)("DefType").ToString Then
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial1").ToString
                            Else
                                DG1(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial2").ToString
                            End If
                            DG1(5, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Mensure").ToString
                            DG1(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Color").ToString
                            If Val(DG1(7, Row).Value) = 0 Then DG1(7, Row).Value = 1
                            ' NumType is copied into column 8 as text; the next line multiplies it
                            ' through Val.
                            DG1(8, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("NumType").ToString
                            ' Column 9 is column 7 times column 8, rounded to Users_Digits places.
                            ' For example, 3 in column 7 and NumType "12" give 36; 2.5 and 4 with
                            ' Users_Digits = 2 give 10.
                            DG1(9, Row).Value = Math.Round(Val(DG1(7, Row).Value) * Val(DG1(8, Row).Value), Users_Digits)
                            ' Unlike the other layout, the price here is always looked up with
                            ' Type1, whatever DefType says.
                            DG1(10, Row).Value = Get_UPrice(DG1(2, Row).Value, "", DS.Tables("Stock_A").Rows(i - 1)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        ' Sum_Qty runs after each record is written, receiving the grid number,
                        ' the current cell's column and the row just filled.
                        Call Sum_Qty(Index, DG1.CurrentCell.ColumnIndex, Row)
                        ' A new row is inserted only between records, never after the last one.
                        ' Three records starting at row 5 fill rows 5, 6 and 7, and inserting at 6
                        ' and 7 pushes the rows that were below further down.
                        If i < DS.Tables("Stock_A").Rows.Count Then
                            Row += 1 : DG1.Rows.Insert(Row)
                            ' Moving the current cell to the new row keeps the same column, so the
                            ' next Sum_Qty call receives the same column index.
                            DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                        End If
                    ElseIf Index = 2 Then
                        ' Same steps as the DG1 block, with identical column numbers, applied to
                        ' DG2.
                        If DG2(0, Row).Value = "" Then
                            DG2(0, Row).Value = Users_Stock
                        End If
                        DG2(1, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("SGroup").ToString
                        DG2(2, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Code").ToString
                        DG2(3, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(i - 1)("DefType").ToString Then
                                DG2(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Type1").ToString
                                DG2(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial1").ToString
                            Else
                                DG2(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Type2").ToString
                                DG2(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial2").ToString
                            End If
                            DG2(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Mensure").ToString
                            DG2(7, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Color").ToString
                            If Val(DG2(8, Row).Value) = 0 Then DG2(8, Row).Value = 1
                            DG2(10, Row).Value = Get_UPrice(DG2(2, Row).Value, "", DG2(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            If DS.Tables("Stock_A").Rows(i - 1)("DefType").ToString Then
                                DG2(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial1").ToString
                            Else
                                DG2(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial2").ToString
                            End If
                            DG2(5, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Mensure").ToString
                            DG2(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Color").ToString
                            If Val(DG2(7, Row).Value) = 0 Then DG2(7, Row).Value = 1
                            DG2(8, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("NumType").ToString
                            DG2(9, Row).Value = Math.Round(Val(DG2(7, Row).Value) * Val(DG2(8, Row).Value), Users_Digits)
                            DG2(10, Row).Value = Get_UPrice(DG2(2, Row).Value, "", DS.Tables("Stock_A").Rows(i - 1)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Call Sum_Qty(Index, DG2.CurrentCell.ColumnIndex, Row)
                        If i < DS.Tables("Stock_A").Rows.Count Then
                            ' Inserting at Row shifts DG2's existing rows down, so rows the user
                            ' had below the starting row stay after the picked items.
                            Row += 1 : DG2.Rows.Insert(Row)
                            DG2.CurrentCell = DG2.Rows(Row).Cells(DG2.CurrentCell.ColumnIndex)
                        End If
                    ElseIf Index = 3 Then
                        ' Same steps again for DG3, keeping the same column numbering for both
                        ' layouts.
                        If DG3(0, Row).Value = "" Then
                            DG3(0, Row).Value = Users_Stock
                        End If
                        DG3(1, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("SGroup").ToString
                        DG3(2, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Code").ToString
                        DG3(3, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(i - 1)("DefType").ToString Then
                                DG3(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Type1").ToString
                                DG3(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial1").ToString
                            Else
                                DG3(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Type2").ToString
                                DG3(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial2").ToString
                            End If
                            DG3(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Mensure").ToString
                            DG3(7, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Color").ToString
                            If Val(DG3(8, Row).Value) = 0 Then DG3(8, Row).Value = 1
                            DG3(10, Row).Value = Get_UPrice(DG3(2, Row).Value, "", DG3(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            If DS.Tables("Stock_A").Rows(i - 1)("DefType").ToString Then
                                DG3(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial1").ToString
                            Else
                                DG3(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Serial2").ToString
                            End If
                            DG3(5, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Mensure").ToString
                            DG3(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("Color").ToString
                            If Val(DG3(7, Row).Value) = 0 Then DG3(7, Row).Value = 1
                            DG3(8, Row).Value = DS.Tables("Stock_A").Rows(i - 1)("NumType").ToString
                            DG3(9, Row).Value = Math.Round(Val(DG3(7, Row).Value) * Val(DG3(8, Row).Value), Users_Digits)
                            DG3(10, Row).Value = Get_UPrice(DG3(2, Row).Value, "", DS.Tables("Stock_A").Rows(i - 1)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Call Sum_Qty(Index, DG3.CurrentCell.ColumnIndex, Row)
                        If i < DS.Tables("Stock_A").Rows.Count Then
                            Row += 1 : DG3.Rows.Insert(Row)
                            DG3.CurrentCell = DG3.Rows(Row).Cells(DG3.CurrentCell.ColumnIndex)
                        End If
                    End If
                    ' DoEvents lets the form repaint and handle input between records, which
                    ' matters when many records are flagged.
                    Application.DoEvents()
                Next
                ' DataSet.Clear removes every row from every table in DS, so the flagged records
                ' read above do not remain in it for the next Read_To_DataSet call.
                DS.Clear()
            ElseIf i = 1 Then
                ' In the OK path, i restarts at 0 and counts the dialog rows processed so far.
                ' That count decides whether another grid row is inserted.
                i = 0
                If Index = 1 Then
                    Row = DG1.CurrentRow.Index
                ElseIf Index = 2 Then
                    Row = DG2.CurrentRow.Index
                Else
                    Row = DG3.CurrentRow.Index
                End If
                ' FirstRow marks the row the user started on, so the cleanup after the loop can
                ' only remove rows this routine inserted.
                Dim FirstRow As Int32 = Row
                ' One database lookup runs for each row highlighted in the dialog's grid, in the
                ' order the SelectedRows collection returns them.
                For Each ObjGrid As DataGridViewRow In MyFrmList.DG.SelectedRows
                    ' The record is found by its Number, taken from column 0 of the highlighted
                    ' dialog row and joined directly into the query text.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & MyFrmList.DG(0, ObjGrid.Index).Value _
                              , "Stock_A", DS)
                    ' Every highlighted row is counted, even one whose lookup finds nothing, so
                    ' the insert test below compares against the full selection count.
                    i += 1
                    ' When the lookup finds nothing, no cell is written and no row is inserted.
                    ' Row stays put, so the next record that is found fills the same row.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If Index = 1 Then
                            If DG1(0, Row).Value = "" Then
                                DG1(0, Row).Value = Users_Stock
                            End If
                            ' Only the first returned record, Rows(0), is used for each
                            ' highlighted row.
                            DG1(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                            DG1(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                            DG1(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                            If Users_Check(11) = True Then
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                    DG1(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                    DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                                Else
                                    DG1(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                    DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                                End If
                                DG1(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                                DG1(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                                If Val(DG1(8, Row).Value) = 0 Then DG1(8, Row).Value = 1
                                DG1(10, Row).Value = Get_UPrice(DG1(2, Row).Value, "", DG1(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                            Else
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                    DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                                Else
                                    DG1(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                                End If
                                DG1(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                                DG1(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                                If Val(DG1(7, Row).Value) = 0 Then DG1(7, Row).Value = 1
                                DG1(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                                DG1(9, Row).Value = Math.Round(Val(DG1(7, Row).Value) * Val(DG1(8, Row).Value), Users_Digits)
                                DG1(10, Row).Value = Get_UPrice(DG1(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                            End If
                            Call Sum_Qty(Index, DG1.CurrentCell.ColumnIndex, Row)
                            ' An extra row is inserted while highlighted rows remain to be
                            ' processed. If those remaining rows then find no record, the inserted
                            ' row stays empty until the cleanup below.
                            If i < MyFrmList.DG.SelectedRows.Count Then
                                Row += 1 : DG1.Rows.Insert(Row)
                                DG1.CurrentCell = DG1.Rows(Row).Cells(DG1.CurrentCell.ColumnIndex)
                            End If
                        ElseIf Index = 2 Then
                            ' DG2 receives the same per-record filling as DG1, with identical
                            ' column numbers for both layouts.
                            If DG2(0, Row).Value = "" Then
                                DG2(0, Row).Value = Users_Stock
                            End If
                            DG2(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                            DG2(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                            DG2(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                            If Users_Check(11) = True Then
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                    DG2(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                    DG2(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                                Else
                                    DG2(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                    DG2(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                                End If
                                DG2(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                                DG2(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                                If Val(DG2(8, Row).Value) = 0 Then DG2(8, Row).Value = 1
                                DG2(10, Row).Value = Get_UPrice(DG2(2, Row).Value, "", DG2(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                            Else
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                    DG2(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                                Else
                                    DG2(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                                End If
                                DG2(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                                DG2(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                                If Val(DG2(7, Row).Value) = 0 Then DG2(7, Row).Value = 1
                                DG2(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                                DG2(9, Row).Value = Math.Round(Val(DG2(7, Row).Value) * Val(DG2(8, Row).Value), Users_Digits)
                                DG2(10, Row).Value = Get_UPrice(DG2(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                            End If
                            Call Sum_Qty(Index, DG2.CurrentCell.ColumnIndex, Row)
                            If i < MyFrmList.DG.SelectedRows.Count Then
                                Row += 1 : DG2.Rows.Insert(Row)
                                DG2.CurrentCell = DG2.Rows(Row).Cells(DG2.CurrentCell.ColumnIndex)
                            End If
                        ElseIf Index = 3 Then
                            ' DG3 receives the same per-record filling, again matching DG1's
                            ' columns.
                            If DG3(0, Row).Value = "" Then
                                DG3(0, Row).Value = Users_Stock
                            End If
                            DG3(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                            DG3(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                            DG3(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                            If Users_Check(11) = True Then
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                    DG3(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                    DG3(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                                Else
                                    DG3(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                    DG3(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                                End If
                                DG3(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                                DG3(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                                If Val(DG3(8, Row).Value) = 0 Then DG3(8, Row).Value = 1
                                DG3(10, Row).Value = Get_UPrice(DG3(2, Row).Value, "", DG3(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                            Else
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                    DG3(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                                Else
                                    DG3(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                                End If
                                DG3(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                                DG3(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                                If Val(DG3(7, Row).Value) = 0 Then DG3(7, Row).Value = 1
                                DG3(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                                DG3(9, Row).Value = Math.Round(Val(DG3(7, Row).Value) * Val(DG3(8, Row).Value), Users_Digits)
                                DG3(10, Row).Value = Get_UPrice(DG3(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                            End If
                            Call Sum_Qty(Index, DG3.CurrentCell.ColumnIndex, Row)
                            If i < MyFrmList.DG.SelectedRows.Count Then
                                Row += 1 : DG3.Rows.Insert(Row)
                                DG3.CurrentCell = DG3.Rows(Row).Cells(DG3.CurrentCell.ColumnIndex)
                            End If
                        End If
                        ' DoEvents runs only after a found record has been written, so lookups
                        ' that find nothing do not yield to the UI.
                        Application.DoEvents()
                    End If
                    ' DS is cleared after every lookup, found or not, so the check of Rows.Count
                    ' above sees only that single lookup's result.
                    DS.Clear()
                Next
                ' Removes the trailing blank row left when the last highlighted rows found
                ' nothing. For example, with three rows highlighted from row 5 and the third not
                ' found, rows 5 and 6 are filled, row 7 was inserted but has no code, and it is
                ' removed. Row > FirstRow keeps the starting row itself from ever being removed.
                If Index = 1 AndAlso Row > FirstRow AndAlso DG1(2, Row).Value = "" Then DG1.Rows.RemoveAt(Row)
                If Index = 2 AndAlso Row > FirstRow AndAlso DG2(2, Row).Value = "" Then DG2.Rows.RemoveAt(Row)
                If Index = 3 AndAlso Row > FirstRow AndAlso DG3(2, Row).Value = "" Then DG3.Rows.RemoveAt(Row)
            End If
            ' Disposal comes after both branches because the OK path still reads MyFrmList.DG, and
            ' a form shown with ShowDialog is not disposed when it closes.
            MyFrmList.Dispose()
        End If
    End Sub
End Class
