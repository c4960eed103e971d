' Rebuilds one of the form's four grids, chosen by Index, from the Stock_A, Stock_B and Stock_C
' tables, driven by the record number NumRec, the item code in SCode and the store in Stock.Text.
' Grid 1 sums the item's quantities per store and also refills the Stock list, whose current text
' then filters grid 3. Grid 3 builds a colour-by-measure matrix and runs one summing query per
' cell, while grids 2 and 4 copy this record's Stock_C lines and add 50 numbered blank rows. All
' reads go through Read_To_DataSet into the DataSets DS, DS1 and DS2, and each branch clears the
' tables it read before it finishes.
Partial Public Class FrmANA6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Index 1 to 4 picks DG1 to DG4, and any other value does nothing. Each branch first empties
    ''' its grid, so calling it again redraws the grid rather than appending to it.
    ''' </summary>
    Private Sub Ref(ByVal Index As Integer)
        ' With Resume Next, a statement that throws is skipped and the next one runs. A failed
        ' query or a missing column therefore leaves the affected cells or boxes unchanged instead
        ' of stopping the refresh.
        On Error Resume Next

        ' I1 starts at -1 because the fill loops increment it before use, which makes the first
        ' filled grid row 0.
        Dim I As Integer, I1 As Integer = -1

        If Index = 1 Then
            Dim DGV As DataGridView = DG1
            ' The store list is rebuilt only from stores that get a grid row below; if Stock_A has
            ' no row for NumRec, it stays empty.
            Stock.Items.Clear()
            ' Columns 1 to 8 form four pairs, each headed by the two unit names in Type1 and
            ' Type2, matching the FNum, NumIn, NumOut and NumNow sums filled below.
            DGV.ColumnCount = 9
            DGV.Columns(0).HeaderText = "المستودع"
            DGV.Columns(1).HeaderText = Type1.Text
            DGV.Columns(2).HeaderText = Type2.Text
            DGV.Columns(3).HeaderText = Type1.Text
            DGV.Columns(4).HeaderText = Type2.Text
            DGV.Columns(5).HeaderText = Type1.Text
            DGV.Columns(6).HeaderText = Type2.Text
            DGV.Columns(7).HeaderText = Type1.Text
            DGV.Columns(8).HeaderText = Type2.Text
            ' The loop bound is read once and row 0 is removed on each pass, so every row goes:
            ' with 3 rows, passes 0 to 2 each remove the current first row.
            For I = 0 To DGV.RowCount - 1
                DGV.Rows.RemoveAt(0)
            Next

            ' NumRec is joined into the SQL unquoted, so it must be numeric for the query to run.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumRec, "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                ' Each column name is US followed by the base name, so the same code reads
                ' whichever column set that prefix selects.
                FNum1.Text = DS.Tables("Stock_A").Rows(0).Item(US & "FNum1").ToString
                FNum2.Text = DS.Tables("Stock_A").Rows(0).Item(US & "FNum2").ToString
                NumIn1.Text = DS.Tables("Stock_A").Rows(0).Item(US & "NumIn1").ToString
                NumIn2.Text = DS.Tables("Stock_A").Rows(0).Item(US & "NumIn2").ToString
                NumOut1.Text = DS.Tables("Stock_A").Rows(0).Item(US & "NumOut1").ToString
                NumOut2.Text = DS.Tables("Stock_A").Rows(0).Item(US & "NumOut2").ToString
                NumNow1.Text = DS.Tables("Stock_A").Rows(0).Item(US & "NumNow1").ToString
                NumNow2.Text = DS.Tables("Stock_A").Rows(0).Item(US & "NumNow2").ToString
                ' Sums every quantity column of Stock_B for the item in SCode, one row per store,
                ' ordered by store. Quotes in the code are doubled so they stay inside the SQL
                ' string literal.
                Call Read_To_DataSet("Select Sum([FNum1]) AS SFNum1" & _
                                     ", Sum([FNum2]) AS SFNum2" & _
                                     ", Sum([UFNum1]) AS USFNum1" & _
                                     ", Sum([UFNum2]) AS USFNum2" & _
                                     ", Sum([NumIn1]) AS SNumIn1" & _
                                     ", Sum([NumIn2]) AS SNumIn2" & _
                                     ", Sum([UNumIn1]) AS USNumIn1" & _
                                     ", Sum([UNumIn2]) AS USNumIn2" & _
                                     ", Sum([NumOut1]) AS SNumOut1" & _
                                     ", Sum([NumOut2]) AS SNumOut2" & _
                                     ", Sum([UNumOut1]) AS USNumOut1" & _
                                     ", Sum([UNumOut2]) AS USNumOut2" & _
                                     ", Sum([NumNow1]) AS SNumNow1" & _
                                     ", Sum([NumNow2]) AS SNumNow2" & _
                                     ", Sum([UNumNow1]) AS USNumNow1" & _
                                     ", Sum([UNumNow2]) AS USNumNow2, [Stock] From [Stock_B] Where " & _
                                     "[Code] = '" & Replace(SCode.Text, "'", "''") & "' Group By [Stock] Order By [Stock]", _
                                     "Stock_B", DS)
                For I = 1 To DS.Tables("Stock_B").Rows.Count
                    If Val(DS.Tables("Stock_B").Rows(I - 1).Item("SFNum1").ToString) <> 0 Or _
                       Val(DS.Tables("Stock_B").Rows(I - 1).Item("SFNum2").ToString) <> 0 Or _
                       Val(DS.Tables("Stock_B").Rows(I - 1).Item("SNumIn1").ToString) <> 0 Or _
                       Val(DS.Tables("Stock_B").Rows(I - 1).Item("SNumIn2").ToString) <> 0 Or _
                       Val(DS.Tables("Stock_B").Rows(I - 1).Item("SNumOut1").ToString) <> 0 Or _
                       Val(DS.Tables("Stock_B").Rows(I - 1).Item("SNumOut2").ToString) <> 0 Or _
                       Val(DS.Tables("Stock_B").Rows(I - 1).Item("SNumNow1").ToString) <> 0 Or _
                       Val(DS.Tables("Stock_B").Rows(I - 1).Item("SNumNow2").ToString) <> 0 Then
                        ' The grid grows by one row before I1 moves to it, so I1 is the grid row
                        ' and I - 1 is the data row.
                        DGV.RowCount += 1
                        I1 += 1
                        ' Stock entries are added in grid-row order, so list index and grid row
                        ' match.
                        Stock.Items.Add(DS.Tables("Stock_B").Rows(I - 1).Item("Stock").ToString)
                        DGV.Item(0, I1).Value = DS.Tables("Stock_B").Rows(I - 1).Item("Stock").ToString
                        ' Val turns an empty sum into 0, and rounding to Users_Digits = 2 turns
                        ' 12.3456 into 12.35 before Add_To_DG places it in grid 1 at row I1 and
                        ' the given column.
                        Call Add_To_DG(1, I1, 1, Math.Round(Val(DS.Tables("Stock_B").Rows(I - 1).Item(US & "SFNum1").ToString), Users_Digits), 0)
                        Call Add_To_DG(1, I1, 2, Math.Round(Val(DS.Tables("Stock_B").Rows(I - 1).Item(US & "SFNum2").ToString), Users_Digits), 0)
                        Call Add_To_DG(1, I1, 3, Math.Round(Val(DS.Tables("Stock_B").Rows(I - 1).Item(US & "SNumIn1").ToString), Users_Digits), 0)
                        Call Add_To_DG(1, I1, 4, Math.Round(Val(DS.Tables("Stock_B").Rows(I - 1).Item(US & "SNumIn2").ToString), Users_Digits), 0)
                        Call Add_To_DG(1, I1, 5, Math.Round(Val(DS.Tables("Stock_B").Rows(I - 1).Item(US & "SNumOut1").ToString), Users_Digits), 0)
                        Call Add_To_DG(1, I1, 6, Math.Round(Val(DS.Tables("Stock_B").Rows(I - 1).Item(US & "SNumOut2").ToString), Users_Digits), 0)
                        Call Add_To_DG(1, I1, 7, Math.Round(Val(DS.Tables("Stock_B").Rows(I - 1).Item(US & "SNumNow1").ToString), Users_Digits), 0)
                        Call Add_To_DG(1, I1, 8, Math.Round(Val(DS.Tables("Stock_B").Rows(I - 1).Item(US & "SNumNow2").ToString), Users_Digits), 0)
                    End If
                Next I
                ' Stock_B is cleared only inside the branch that queried it.
                DS.Tables("Stock_B").Clear()
            End If
            Call DG_Size(1)
            ' Stock_A is cleared even when it returned no row, so the next call's Rows(0) cannot
            ' be this record's leftover row.
            DS.Tables("Stock_A").Clear()
            DGV = Nothing
        ElseIf Index = 2 Then
            Dim DGV As DataGridView = DG2
            DGV.ColumnCount = 10
            DGV.Columns(0).HeaderText = "رمز المادة"
            DGV.Columns(1).HeaderText = "إسم المادة"
            DGV.Columns(2).HeaderText = "القياس"
            DGV.Columns(3).HeaderText = "اللون"
            DGV.Columns(4).HeaderText = "نوع التسعير"
            ' Users_Check(11) switches columns 5 and 6 from the two unit names to fixed count and
            ' unit headers.
            If Users_Check(11) Then
                DGV.Columns(5).HeaderText = "العدد"
                DGV.Columns(6).HeaderText = "الوحدة"
            Else
                DGV.Columns(5).HeaderText = Type1.Text
                DGV.Columns(6).HeaderText = Type2.Text
            End If
            DGV.Columns(7).HeaderText = "السعر الإفرادي"
            DGV.Columns(8).HeaderText = "السعر الإجمالي"
            ' Sorting is turned off on columns 0 to 8, so rows keep the query's Code order; column
            ' 9 gets no header and keeps its default sort mode.
            DG2.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            DG2.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            DG2.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            DG2.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            DG2.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
            DG2.Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable
            DG2.Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable
            DG2.Columns(7).SortMode = DataGridViewColumnSortMode.NotSortable
            DG2.Columns(8).SortMode = DataGridViewColumnSortMode.NotSortable
            For I = 0 To DGV.RowCount - 1
                DGV.Rows.RemoveAt(0)
            Next

            ' Only this record's Stock_C lines with a nonzero NumCode are loaded here, while grid
            ' 4 takes the NumCode = 0 lines.
            Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumRec & " And [NumCode] <> 0 Order By [Code]", "Stock_C", DS)
            Call DG_Size(2)
            ' Because the grid was emptied and I1 starts at -1, I1 always equals I - 1 and serves
            ' as both the grid row and the data row index.
            For I = 1 To DS.Tables("Stock_C").Rows.Count
                DGV.RowCount += 1
                I1 += 1
                DGV.Item(0, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Code").ToString
                DGV.Item(1, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Name").ToString
                DGV.Item(2, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Mensure").ToString
                DGV.Item(3, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Color").ToString
                DGV.Item(4, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("TPrice").ToString
                DGV.Item(5, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Qty").ToString
                DGV.Item(6, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Type").ToString
                DGV.Item(7, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("UPrice").ToString
                DGV.Item(8, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Total").ToString
            Next I
            ' Fifty blank rows follow the data, so 7 data rows give a grid of 57.
            DGV.RowCount += 50
            DS.Tables("Stock_C").Clear()

            ' Row headers show 1-based numbers on data and blank rows alike.
            For I = 0 To DGV.RowCount - 1
                DGV.Rows(I).HeaderCell.Value = (I + 1).ToString
            Next
            DGV = Nothing
        ElseIf Index = 3 Then
            ' Rows and columns come from Stock_B data for the item in SCode within the store named
            ' by Stock.Text.
            Dim DGV As DataGridView = DG3
            For I = 0 To DGV.RowCount - 1
                DGV.Rows.RemoveAt(0)
            Next

            ' The top-left header names both axes on two lines: colour above, measure below.
            DG3.TopLeftHeaderCell.Value = "اللون" & vbCrLf & "القياس"
            ' Distinct colours go to DS1 and distinct measures to DS2, with one row per value from
            ' each grouped query.
            Call Read_To_DataSet("SELECT [Color] FROM [Stock_B] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Stock] = '" & Replace(Stock.Text, "'", "''") & "' Group By [Color]", "Stock_B", DS1)
            Call Read_To_DataSet("SELECT [Mensure] FROM [Stock_B] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Stock] = '" & Replace(Stock.Text, "'", "''") & "' Group By [Mensure]", "Stock_B", DS2)
            ' With neither colours nor measures, the grid gets no columns. Otherwise it gets one
            ' column per colour and one row per measure; for example, 3 colours and 2 measures
            ' give a 2 by 3 matrix.
            If DS1.Tables("Stock_B").Rows.Count = 0 And DS2.Tables("Stock_B").Rows.Count = 0 Then
                DGV.ColumnCount = 0
            Else
                DGV.ColumnCount = DS1.Tables("Stock_B").Rows.Count
                DGV.RowCount += DS2.Tables("Stock_B").Rows.Count
            End If
            For I = 0 To DS1.Tables("Stock_B").Rows.Count - 1
                DGV.Columns(I).HeaderText = DS1.Tables("Stock_B").Rows(I).Item("Color").ToString
            Next
            For I = 0 To DS2.Tables("Stock_B").Rows.Count - 1
                DGV.Rows(I).HeaderCell.Value = DS2.Tables("Stock_B").Rows(I).Item("Mensure").ToString
            Next

            ' The per-cell queries below reuse the Stock_B table name in DS1, so it is emptied
            ' first.
            DS1.Clear()
            DS2.Clear()

            ' One summing query runs per cell, filtered by item, the column header as colour, the
            ' row header as measure, and the store; a 2 by 3 matrix means 6 queries.
            For I = 0 To DGV.RowCount - 1
                For I1 = 0 To DGV.ColumnCount - 1
                    Call Read_To_DataSet("Select Sum([FNum1]) AS SFNum1" & _
                                         ", Sum([FNum2]) AS SFNum2" & _
                                         ", Sum([UFNum1]) AS USFNum1" & _
                                         ", Sum([UFNum2]) AS USFNum2" & _
                                         ", Sum([NumIn1]) AS SNumIn1" & _
                                         ", Sum([NumIn2]) AS SNumIn2" & _
                                         ", Sum([UNumIn1]) AS USNumIn1" & _
                                         ", Sum([UNumIn2]) AS USNumIn2" & _
                                         ", Sum([NumOut1]) AS SNumOut1" & _
                                         ", Sum([NumOut2]) AS SNumOut2" & _
                                         ", Sum([UNumOut1]) AS USNumOut1" & _
                                         ", Sum([UNumOut2]) AS USNumOut2" & _
                                         ", Sum([NumNow1]) AS SNumNow1" & _
                                         ", Sum([NumNow2]) AS SNumNow2" & _
                                         ", Sum([UNumNow1]) AS USNumNow1" & _
                                         ", Sum([UNumNow2]) AS USNumNow2 From [Stock_B] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Color] = '" & _
                                         Replace(DGV.Columns(I1).HeaderText, "'", "''") & "' And [Mensure] = '" & Replace(CStr(DGV.Rows(I).HeaderCell.Value), "'", "''") & _
                                         "' And [Stock] = '" & Replace(Stock.Text, "'", "''") & "'", "Stock_B", DS1)
                    ' An aggregate without Group By returns one row even when nothing matches, so
                    ' Rows(0) exists and Val turns its null sums into 0. The checked option picks
                    ' the FNum, NumIn, NumOut or NumNow pair sent as two values; with none
                    ' checked, the cell stays empty.
                    If Option1.Checked Then
                        Call Add_To_DG(3, I, I1, Math.Round(Val(DS1.Tables("Stock_B").Rows(0).Item(US & "SFNum1").ToString), Users_Digits), Math.Round(Val(DS1.Tables("Stock_B").Rows(0).Item(US & "SFNum2").ToString), Users_Digits))
                    ElseIf Option2.Checked Then
                        Call Add_To_DG(3, I, I1, Math.Round(Val(DS1.Tables("Stock_B").Rows(0).Item(US & "SNumIn1").ToString), Users_Digits), Math.Round(Val(DS1.Tables("Stock_B").Rows(0).Item(US & "SNumIn2").ToString), Users_Digits))
                    ElseIf Option3.Checked Then
                        Call Add_To_DG(3, I, I1, Math.Round(Val(DS1.Tables("Stock_B").Rows(0).Item(US & "SNumOut1").ToString), Users_Digits), Math.Round(Val(DS1.Tables("Stock_B").Rows(0).Item(US & "SNumOut2").ToString), Users_Digits))
                    ElseIf Option4.Checked Then
                        Call Add_To_DG(3, I, I1, Math.Round(Val(DS1.Tables("Stock_B").Rows(0).Item(US & "SNumNow1").ToString), Users_Digits), Math.Round(Val(DS1.Tables("Stock_B").Rows(0).Item(US & "SNumNow2").ToString), Users_Digits))
                    End If
                    ' Emptying DS1 after each cell keeps the next cell's Rows(0) from being this
                    ' cell's row.
                    DS1.Clear()
                Next I1
            Next I

            DGV = Nothing
        ElseIf Index = 4 Then
            Dim DGV As DataGridView = DG4
            ' Six columns are created but only five get headers; column 5 receives the raw Type
            ' value behind the unit name in column 3.
            DGV.ColumnCount = 6
            DGV.Columns(0).HeaderText = "رمز المورد"
            DGV.Columns(1).HeaderText = "إسم المورد"
            DGV.Columns(2).HeaderText = "رمز المادة"
            DGV.Columns(3).HeaderText = "الوحدة"
            DGV.Columns(4).HeaderText = "السعر الإفرادي"
            DG4.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            DG4.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            DG4.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            DG4.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            DG4.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
            For I = 0 To DGV.RowCount - 1
                DGV.Rows.RemoveAt(0)
            Next

            ' Loads this record's Stock_C lines with NumCode = 0 and a non-empty Mensure, the
            ' counterpart of grid 2's NumCode <> 0 filter.
            Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumRec & " And [NumCode] = 0 And [Mensure] <> '' Order By [Code]", "Stock_C", DS)
            Call DG_Size(4)
            For I = 1 To DS.Tables("Stock_C").Rows.Count
                DGV.RowCount += 1
                I1 += 1
                ' Columns 0 to 2 take the Mensure, Name and Color fields in that order.
                DGV.Item(0, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Mensure").ToString
                DGV.Item(1, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Name").ToString
                DGV.Item(2, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Color").ToString
                ' Type 0 shows the first unit name and any other number shows the second, so Type
                ' 1 and Type 2 both show Type2.Text.
                If CDbl(DS.Tables("Stock_C").Rows(I1).Item("Type").ToString) = 0 Then
                    DGV.Item(3, I1).Value = Type1.Text
                Else
                    DGV.Item(3, I1).Value = Type2.Text
                End If
                DGV.Item(4, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("UPrice").ToString
                DGV.Item(5, I1).Value = DS.Tables("Stock_C").Rows(I1).Item("Type").ToString
            Next I
            ' As in grid 2, 50 blank numbered rows follow the data.
            DGV.RowCount += 50
            DS.Tables("Stock_C").Clear()

            For I = 0 To DGV.RowCount - 1
                DGV.Rows(I).HeaderCell.Value = (I + 1).ToString
            Next
            DGV = Nothing
        End If
    End Sub

End Class
