' Refreshes one of four data grids on this form, chosen by Index, from the Stock_A, Stock_B and
' Stock_C tables. Index 1 shows per-warehouse totals for the product code in SCode and refills the
' Stock list. Index 3 filters by Stock.Text, whose choices Index 1 fills, and builds a
' colour-by-size matrix from one sum query per cell. Indexes 2 and 4 list Stock_C lines for record
' NumRec and append 50 blank rows. The form-level datasets DS, DS1 and DS2 are filled through
' Read_To_DataSet and cleared after use, and cells are written through Add_To_DG and DG_Size.
Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form

    Private Sub Ref(ByVal Index As Integer)
        ' Any runtime error jumps to the next statement, so a missing table or column leaves that
        ' step undone while the rest of the refresh still runs.
        On Error Resume Next
        ' Row starts at -1 so that the first increment in any branch points at grid row 0.
        Dim Row As Integer = -1
        Dim i, y, h, w, g, o, u, v As Integer
        Dim DG As DataGridView
        If Index = 1 Then
            DG = DG1
            Stock.Items.Clear()
            ' Columns 1–8 hold four pairs of sums: FNum, NumIn, NumOut and NumNow. Each pair is
            ' headed by the Type1 and Type2 labels.
            DG.ColumnCount = 9
            DG.Columns(0).HeaderText = "Warehouse"
            DG.Columns(1).HeaderText = Type1.Text
            DG.Columns(2).HeaderText = Type2.Text
            DG.Columns(3).HeaderText = Type1.Text
            DG.Columns(4).HeaderText = Type2.Text
            DG.Columns(5).HeaderText = Type1.Text
            DG.Columns(6).HeaderText = Type2.Text
            DG.Columns(7).HeaderText = Type1.Text
            DG.Columns(8).HeaderText = Type2.Text
            ' Removing row 0 once per existing row empties the grid before it is rebuilt.
            For i = 0 To DG.RowCount - 1
                DG.Rows.RemoveAt(0)
            Next
            ' NumRec is concatenated without quotes, so [Number] is compared as a number.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumRec, "Stock_A", DS)
            ' Warehouse rows load only when the Stock_A header record exists. Otherwise the grid
            ' and the Stock list stay empty.
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                FNum1.Text = DS.Tables("Stock_A").Rows(0)(US & "FNum1").ToString
                FNum2.Text = DS.Tables("Stock_A").Rows(0)(US & "FNum2").ToString
                NumIn1.Text = DS.Tables("Stock_A").Rows(0)(US & "NumIn1").ToString
                NumIn2.Text = DS.Tables("Stock_A").Rows(0)(US & "NumIn2").ToString
                NumOut1.Text = DS.Tables("Stock_A").Rows(0)(US & "NumOut1").ToString
                NumOut2.Text = DS.Tables("Stock_A").Rows(0)(US & "NumOut2").ToString
                NumNow1.Text = DS.Tables("Stock_A").Rows(0)(US & "NumNow1").ToString
                NumNow2.Text = DS.Tables("Stock_A").Rows(0)(US & "NumNow2").ToString

                ' Groups Stock_B by warehouse for the current code, with quotes in SCode.Text
                ' doubled so they stay literal. Each sum is returned under an S alias and a US
                ' alias. The filter below reads the S aliases, while the cell values read names
                ' built with the US prefix.
                Read_To_DataSet("Select Sum([FNum1]) AS SFNum1, Sum([FNum2]) AS SFNum2, Sum([UFNum1]) AS USFNum1, Sum([UFNum2]) AS USFNum2, " _
                & "Sum([NumIn1]) AS SNumIn1, Sum([NumIn2]) AS SNumIn2, Sum([UNumIn1]) AS USNumIn1, Sum([UNumIn2]) AS USNumIn2, " _
                & "Sum([NumOut1]) AS SNumOut1, Sum([NumOut2]) AS SNumOut2, Sum([UNumOut1]) AS USNumOut1, Sum([UNumOut2]) AS USNumOut2, " _
                & "Sum([NumNow1]) AS SNumNow1, Sum([NumNow2]) AS SNumNow2, Sum([UNumNow1]) AS USNumNow1, Sum([UNumNow2]) AS USNumNow2, " _
                & "[Stock] From [Stock_B] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' Group By [Stock] Order By [Stock]", "Stock_B", DS)

                ' y counts from 1, so every row access uses y - 1.
                For y = 1 To DS.Tables("Stock_B").Rows.Count
                    ' A warehouse is shown only if at least one of its eight sums is non-zero. A
                    ' null sum gives an empty string, and Val turns that into 0. A warehouse whose
                    ' sums are all zero is therefore skipped in both the grid and the Stock list.
                    If Val(DS.Tables("Stock_B").Rows(y - 1)("SFNum1").ToString) <> 0 Or Val(DS.Tables("Stock_B").Rows(y - 1)("SFNum2").ToString) <> 0 Or Val(DS.Tables("Stock_B").Rows(y - 1)("SNumIn1").ToString) <> 0 _
                     Or Val(DS.Tables("Stock_B").Rows(y - 1)("SNumIn2").ToString) <> 0 Or Val(DS.Tables("Stock_B").Rows(y - 1)("SNumOut1").ToString) <> 0 Or Val(DS.Tables("Stock_B").Rows(y - 1)("SNumOut2").ToString) <> 0 _
                     Or Val(DS.Tables("Stock_B").Rows(y - 1)("SNumNow1").ToString) <> 0 Or Val(DS.Tables("Stock_B").Rows(y - 1)("SNumNow2").ToString) <> 0 Then
                        DG.RowCount += 1
                        Row += 1
                        ' The Stock list gets the same warehouses in the same order as the grid
                        ' rows.
                        Stock.Items.Add(DS.Tables("Stock_B").Rows(y - 1)("Stock").ToString)
                        DG(0, Row).Value = DS.Tables("Stock_B").Rows(y - 1)("Stock").ToString
                        ' Each value is rounded to Users_Digits places before being passed to
                        ' Add_To_DG. The trailing 0 fills its second value argument, which is
                        ' unused in this layout.
                        Add_To_DG(Index, Row, 1, Math.Round(Val(DS.Tables("Stock_B").Rows(y - 1)(US & "SFNum1").ToString), Users_Digits), 0)
                        Add_To_DG(Index, Row, 2, Math.Round(Val(DS.Tables("Stock_B").Rows(y - 1)(US & "SFNum2").ToString), Users_Digits), 0)
                        Add_To_DG(Index, Row, 3, Math.Round(Val(DS.Tables("Stock_B").Rows(y - 1)(US & "SNumIn1").ToString), Users_Digits), 0)
                        Add_To_DG(Index, Row, 4, Math.Round(Val(DS.Tables("Stock_B").Rows(y - 1)(US & "SNumIn2").ToString), Users_Digits), 0)
                        Add_To_DG(Index, Row, 5, Math.Round(Val(DS.Tables("Stock_B").Rows(y - 1)(US & "SNumOut1").ToString), Users_Digits), 0)
                        Add_To_DG(Index, Row, 6, Math.Round(Val(DS.Tables("Stock_B").Rows(y - 1)(US & "SNumOut2").ToString), Users_Digits), 0)
                        Add_To_DG(Index, Row, 7, Math.Round(Val(DS.Tables("Stock_B").Rows(y - 1)(US & "SNumNow1").ToString), Users_Digits), 0)
                        Add_To_DG(Index, Row, 8, Math.Round(Val(DS.Tables("Stock_B").Rows(y - 1)(US & "SNumNow2").ToString), Users_Digits), 0)
                    End If
                Next
                ' The grouped results are cleared so this table holds nothing from this refresh
                ' afterwards.
                DS.Tables("Stock_B").Clear()
            End If
            DG_Size(Index)
            DS.Tables("Stock_A").Clear()
            DG = Nothing
        ElseIf Index = 2 Then
            DG = DG2
            DG.ColumnCount = 10
            DG.Columns(0).HeaderText = "Product Code"
            DG.Columns(1).HeaderText = "Product Name"
            DG.Columns(2).HeaderText = "Size"
            DG.Columns(3).HeaderText = "Color"
            DG.Columns(4).HeaderText = "Pricing Method"
            ' When Users_Check(11) is set, columns 5 and 6 get generic Qty/Type headings instead
            ' of the two unit labels.
            If Users_Check(11) Then
                DG.Columns(5).HeaderText = "Qty"
                DG.Columns(6).HeaderText = "Type"
            Else
                DG.Columns(5).HeaderText = Type1.Text
                DG.Columns(6).HeaderText = Type2.Text
            End If
            DG.Columns(7).HeaderText = "Unit Price"
            DG.Columns(8).HeaderText = "Total Amount"
            DG.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(6).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(7).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(8).SortMode = DataGridViewColumnSortMode.NotSortable

            For i = 0 To DG.RowCount - 1
                DG.Rows.RemoveAt(0)
            Next

            ' Loads only lines with a non-zero NumCode, sorted by product code. Index 4 loads the
            ' NumCode = 0 lines instead.
            Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumRec & " And [NumCode] <> 0 Order By [Code]", "Stock_C", DS)
            DG_Size(Index)
            ' Row serves as both grid row and data-table row, because both start at 0. On the
            ' first pass Row goes from -1 to 0 and table row 0 fills grid row 0. The loop counter
            ' g is not used inside the loop.
            For g = 1 To DS.Tables("Stock_C").Rows.Count
                DG.RowCount += 1
                Row += 1
                DG(0, Row).Value = DS.Tables("Stock_C").Rows(Row)("Code").ToString
                DG(1, Row).Value = DS.Tables("Stock_C").Rows(Row)("Name").ToString
                DG(2, Row).Value = DS.Tables("Stock_C").Rows(Row)("Mensure").ToString
                DG(3, Row).Value = DS.Tables("Stock_C").Rows(Row)("Color").ToString
                ' The pricing method is passed through To_English before display.
                DG(4, Row).Value = To_English(DS.Tables("Stock_C").Rows(Row)("TPrice").ToString)
                DG(5, Row).Value = DS.Tables("Stock_C").Rows(Row)("Qty").ToString
                DG(6, Row).Value = DS.Tables("Stock_C").Rows(Row)("Type").ToString
                DG(7, Row).Value = DS.Tables("Stock_C").Rows(Row)("UPrice").ToString
                DG(8, Row).Value = DS.Tables("Stock_C").Rows(Row)("Total").ToString
            Next

            ' Fifty empty rows follow the loaded lines, for example 3 lines plus 50 gives 53 rows.
            DG.RowCount += 50
            DS.Tables("Stock_C").Clear()

            ' Numbers every row header from 1, so the 53 rows in that example show 1 to 53.
            For u = 0 To DG.RowCount - 1
                DG.Rows(u).HeaderCell.Value = (u + 1).ToString
            Next

            DG = Nothing

        ElseIf Index = 3 Then
            DG = DG3

            For i = 0 To DG.RowCount - 1
                DG.Rows.RemoveAt(0)
            Next
            ' The corner header marks colours as columns and sizes as rows.
            DG3.TopLeftHeaderCell.Value = ("Color" & vbNewLine & "Size")
            ' The distinct colours and sizes for this code and warehouse go into separate
            ' datasets, so both lists are available at once.
            Read_To_DataSet("SELECT [Color] FROM [Stock_B] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Stock] = '" & Replace(Stock.Text, "'", "''") & "' Group By [Color]", "Stock_B", DS1)
            Read_To_DataSet("SELECT [Mensure] FROM [Stock_B] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Stock] = '" & Replace(Stock.Text, "'", "''") & "' Group By [Mensure]", "Stock_B", DS2)

            If DS1.Tables("Stock_B").Rows.Count = 0 And DS2.Tables("Stock_B").Rows.Count = 0 Then
                DG.ColumnCount = 0
            Else
                DG.ColumnCount = DS1.Tables("Stock_B").Rows.Count
                ' The grid was emptied above, so this sets the row count to the number of sizes.
                DG.RowCount += DS2.Tables("Stock_B").Rows.Count
            End If

            For i = 0 To DS1.Tables("Stock_B").Rows.Count - 1
                DG.Columns(i).HeaderText = DS1.Tables("Stock_B").Rows(i)("Color").ToString
            Next
            For y = 0 To DS2.Tables("Stock_B").Rows.Count - 1
                DG.Rows(y).HeaderCell.Value = DS2.Tables("Stock_B").Rows(y)("Mensure").ToString
            Next

            ' The header texts are copied first because DS1 is reused for each cell query below.
            ' Those headers then serve as the Color and Mensure filter values.
            DS1.Clear()
            DS2.Clear()

            ' Runs one aggregate query per cell, for example 3 colours by 4 sizes makes 12
            ' queries.
            For h = 0 To DG.RowCount - 1
                For v = 0 To DG.ColumnCount - 1
                    Read_To_DataSet("Select Sum([FNum1]) AS SFNum1, Sum([FNum2]) AS SFNum2, Sum([UFNum1]) AS USFNum1, Sum([UFNum2]) AS USFNum2, " _
                    & "Sum([NumIn1]) AS SNumIn1, Sum([NumIn2]) AS SNumIn2, Sum([UNumIn1]) AS USNumIn1, Sum([UNumIn2]) AS USNumIn2, " _
                    & "Sum([NumOut1]) AS SNumOut1, Sum([NumOut2]) AS SNumOut2, Sum([UNumOut1]) AS USNumOut1, Sum([UNumOut2]) AS USNumOut2, " _
                    & "Sum([NumNow1]) AS SNumNow1, Sum([NumNow2]) AS SNumNow2, Sum([UNumNow1]) AS USNumNow1, Sum([UNumNow2]) AS USNumNow2 " _
                    & "From [Stock_B] Where [Code] = '" & Replace(SCode.Text, "'", "''") & "' And [Color] = '" & Replace(DG.Columns(v).HeaderText, "'", "''") & "' And [Mensure] = '" & Replace(CStr(DG.Rows(h).HeaderCell.Value), "'", "''") & "' And [Stock] = '" & Replace(Stock.Text, "'", "''") & "'", "Stock_B", DS1)
                    ' The checked option chooses which pair of sums fills the cell: FNum, NumIn,
                    ' NumOut or NumNow. If no option is checked, the cell is not written.
                    If Option1.Checked Then
                        Add_To_DG(Index, h, v, Math.Round(Val(DS1.Tables("Stock_B").Rows(0)(US & "SFNum1").ToString), Users_Digits), Math.Round(Val(DS1.Tables("Stock_B").Rows(0)(US & "SFNum2").ToString), Users_Digits))
                    ElseIf Option2.Checked Then
                        Add_To_DG(Index, h, v, Math.Round(Val(DS1.Tables("Stock_B").Rows(0)(US & "SNumIn1").ToString), Users_Digits), Math.Round(Val(DS1.Tables("Stock_B").Rows(0)(US & "SNumIn2").ToString), Users_Digits))
                    ElseIf Option3.Checked Then
                        Add_To_DG(Index, h, v, Math.Round(Val(DS1.Tables("Stock_B").Rows(0)(US & "SNumOut1").ToString), Users_Digits), Math.Round(Val(DS1.Tables("Stock_B").Rows(0)(US & "SNumOut2").ToString), Users_Digits))
                    ElseIf Option4.Checked Then
                        Add_To_DG(Index, h, v, Math.Round(Val(DS1.Tables("Stock_B").Rows(0)(US & "SNumNow1").ToString), Users_Digits), Math.Round(Val(DS1.Tables("Stock_B").Rows(0)(US & "SNumNow2").ToString), Users_Digits))
                    End If
                    ' Clearing the dataset ensures Rows(0) on the next pass comes from that cell's
                    ' own query.
                    DS1.Clear()
                Next
            Next
            DG = Nothing
        ElseIf Index = 4 Then
            DG = DG4
            DG.ColumnCount = 6
            DG.Columns(0).HeaderText = "Supplier Code"
            DG.Columns(1).HeaderText = "Supplier Name"
            DG.Columns(2).HeaderText = "Product Code"
            DG.Columns(3).HeaderText = "Type"
            DG.Columns(4).HeaderText = "Unit Price"
            DG.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(2).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            DG.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable

            For i = 0 To DG.RowCount - 1
                DG.Rows.RemoveAt(0)
            Next

            ' Loads only lines with NumCode = 0 and a non-empty Mensure. Here Mensure fills the
            ' supplier-code column and Color fills the product-code column.
            Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumRec & " And [NumCode] = 0 And [Mensure] <> '' Order By [Code]", "Stock_C", DS)
            DG_Size(Index)
            ' As in Index 2, Row indexes both the grid and the table, starting at 0.
            For o = 1 To DS.Tables("Stock_C").Rows.Count
                DG.RowCount += 1
                Row += 1
                DG(0, Row).Value = DS.Tables("Stock_C").Rows(Row)("Mensure").ToString
                DG(1, Row).Value = DS.Tables("Stock_C").Rows(Row)("Name").ToString
                DG(2, Row).Value = DS.Tables("Stock_C").Rows(Row)("Color").ToString
                ' A Type of 0 shows the Type1 label and any other value shows Type2.
                If DS.Tables("Stock_C").Rows(Row)("Type").ToString = 0 Then
                    DG(3, Row).Value = Type1.Text
                Else
                    DG(3, Row).Value = Type2.Text
                End If
                DG(4, Row).Value = DS.Tables("Stock_C").Rows(Row)("UPrice").ToString
                ' The sixth column gets no header text here and keeps the raw Type value next to
                ' its displayed label.
                DG(5, Row).Value = DS.Tables("Stock_C").Rows(Row)("Type").ToString
            Next
            ' Adds 50 blank rows after the loaded lines, and these are numbered along with them
            ' below.
            DG.RowCount += 50

            DS.Tables("Stock_C").Clear()

            For w = 0 To DG.RowCount - 1
                DG.Rows(w).HeaderCell.Value = (w + 1).ToString
            Next

            DG = Nothing
        End If

    End Sub

End Class
