' Reloads one of three item grids from the Stock_G table for the current record. Index picks DG1,
' DG2 or DG3, and the matching branch loads only rows whose VAT value is 0, 1 or 2. Each branch
' relabels the columns, empties the grid, resizes it through DG_Size, reads the rows into the
' shared DS data set as table Stock_G, copies them cell by cell as strings, and then clears that
' table. Users_Check(11) sets the order of columns 5 to 9 in both the headers and the data, so the
' two must change together. Under On Error Resume Next, any statement that fails is skipped and
' the reload goes on.
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    Private Sub Ref(ByVal Index As Integer)
        ' A failing statement, such as CDate on text that is not a date, is skipped and the next
        ' line runs.
        On Error Resume Next
        ' One counter indexes both the grid row and the table row. It starts at -1 so that the
        ' first increment lands on row 0.
        Dim i6% = -1
        If Index = 1 Then
            With DG1
                ' Headers come from Caption2_List positions 0 to 14 in order, one per grid column.
                For iCol% = 0 To 14
                    .Columns(iCol).HeaderText = Caption2_List.Items(iCol)
                Next
                ' Without Users_Check(11), the data below puts columns 5 to 9 in a different
                ' order. The captions are rearranged in the same way: column 5 takes caption 6,
                ' column 6 takes caption 7, column 7 takes caption 5, and captions 8 and 9 trade
                ' places.
                If Users_Check(11) = False Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If
                ' Removing index 0 once per existing row empties the grid. The loop bound is read
                ' once at the start, so the shrinking RowCount does not shorten the loop.
                For iRow% = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                DG_Size(1)
                ' The VAT = 0 filter is what separates this grid's rows from those of DG2 (VAT 1)
                ' and DG3 (VAT 2). Only rows with an empty TypeE are read, ordered by Num.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [VAT] = 0 And [TypeE] = '' Order By [Num]", "Stock_G", DS)
                ' Each pass adds one grid row and fills it from the table row with the same index.
                ' The two line up only because the grid was emptied first. For three result rows,
                ' the grid gets rows 0 to 2 with header numbers 1 to 3.
                For iRow% = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount = .RowCount + 1
                    i6 = i6 + 1
                    .Rows(i6).HeaderCell.Value = (i6 + 1).ToString
                    .Item(0, i6).Value = DS.Tables("Stock_G").Rows(i6)!Stock.ToString
                    .Item(1, i6).Value = DS.Tables("Stock_G").Rows(i6)!SGroup.ToString
                    .Item(2, i6).Value = DS.Tables("Stock_G").Rows(i6)!Code.ToString
                    .Item(3, i6).Value = DS.Tables("Stock_G").Rows(i6)!Name.ToString
                    .Item(4, i6).Value = DS.Tables("Stock_G").Rows(i6)!BarCode.ToString
                    ' This is the same Users_Check(11) switch as in the header block, so each
                    ' value lands under its matching caption.
                    If Users_Check(11) = True Then
                        .Item(5, i6).Value = DS.Tables("Stock_G").Rows(i6)!Serial.ToString
                        .Item(6, i6).Value = DS.Tables("Stock_G").Rows(i6)!Mensure.ToString
                        .Item(7, i6).Value = DS.Tables("Stock_G").Rows(i6)!Color.ToString
                        .Item(8, i6).Value = DS.Tables("Stock_G").Rows(i6)!Qty.ToString
                        .Item(9, i6).Value = DS.Tables("Stock_G").Rows(i6)!Type.ToString
                    Else
                        .Item(5, i6).Value = DS.Tables("Stock_G").Rows(i6)!Mensure.ToString
                        .Item(6, i6).Value = DS.Tables("Stock_G").Rows(i6)!Color.ToString
                        .Item(7, i6).Value = DS.Tables("Stock_G").Rows(i6)!Serial.ToString
                        .Item(8, i6).Value = DS.Tables("Stock_G").Rows(i6)!Type.ToString
                        .Item(9, i6).Value = DS.Tables("Stock_G").Rows(i6)!Qty.ToString
                    End If
                    .Item(10, i6).Value = DS.Tables("Stock_G").Rows(i6)!UPrice.ToString
                    .Item(11, i6).Value = DS.Tables("Stock_G").Rows(i6)!Total.ToString
                    .Item(12, i6).Value = DS.Tables("Stock_G").Rows(i6)!Note.ToString
                    ' Each date is turned into text, parsed back with CDate under the current
                    ' culture, and rewritten as dd/MM/yyyy. If CDate cannot parse the value, this
                    ' cell stays unset and the loop carries on.
                    .Item(13, i6).Value = Format(CDate(DS.Tables("Stock_G").Rows(i6)!Date1.ToString), "dd/MM/yyyy")
                    .Item(14, i6).Value = Format(CDate(DS.Tables("Stock_G").Rows(i6)!Date2.ToString), "dd/MM/yyyy")
                Next
                ' Fifty empty rows are appended below the loaded ones. With three loaded rows,
                ' RowCount ends at 53.
                .RowCount = .RowCount + 50
                ' After this, DS keeps none of these rows; the grid holds the values only as the
                ' strings copied above.
                DS.Tables("Stock_G").Clear()
            End With
        ElseIf Index = 2 Then
            ' These are the same steps as in the DG1 branch; only the grid, the DG_Size argument
            ' and the VAT = 1 filter differ.
            With DG2
                For iCol% = 0 To 14
                    .Columns(iCol).HeaderText = Caption2_List.Items(iCol)
                Next
                If Users_Check(11) = False Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If
                For iRow% = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                DG_Size(2)
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [VAT] = 1 And [TypeE] = '' Order By [Num]", "Stock_G", DS)
                For iRow% = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount = .RowCount + 1
                    i6 = i6 + 1
                    .Rows(i6).HeaderCell.Value = (i6 + 1).ToString
                    .Item(0, i6).Value = DS.Tables("Stock_G").Rows(i6)!Stock.ToString
                    .Item(1, i6).Value = DS.Tables("Stock_G").Rows(i6)!SGroup.ToString
                    .Item(2, i6).Value = DS.Tables("Stock_G").Rows(i6)!Code.ToString
                    .Item(3, i6).Value = DS.Tables("Stock_G").Rows(i6)!Name.ToString
                    .Item(4, i6).Value = DS.Tables("Stock_G").Rows(i6)!BarCode.ToString
                    If Users_Check(11) = True Then
                        .Item(5, i6).Value = DS.Tables("Stock_G").Rows(i6)!Serial.ToString
                        .Item(6, i6).Value = DS.Tables("Stock_G").Rows(i6)!Mensure.ToString
                        .Item(7, i6).Value = DS.Tables("Stock_G").Rows(i6)!Color.ToString
                        .Item(8, i6).Value = DS.Tables("Stock_G").Rows(i6)!Qty.ToString
                        .Item(9, i6).Value = DS.Tables("Stock_G").Rows(i6)!Type.ToString
                    Else
                        .Item(5, i6).Value = DS.Tables("Stock_G").Rows(i6)!Mensure.ToString
                        .Item(6, i6).Value = DS.Tables("Stock_G").Rows(i6)!Color.ToString
                        .Item(7, i6).Value = DS.Tables("Stock_G").Rows(i6)!Serial.ToString
                        .Item(8, i6).Value = DS.Tables("Stock_G").Rows(i6)!Type.ToString
                        .Item(9, i6).Value = DS.Tables("Stock_G").Rows(i6)!Qty.ToString
                    End If
                    .Item(10, i6).Value = DS.Tables("Stock_G").Rows(i6)!UPrice.ToString
                    .Item(11, i6).Value = DS.Tables("Stock_G").Rows(i6)!Total.ToString
                    .Item(12, i6).Value = DS.Tables("Stock_G").Rows(i6)!Note.ToString
                    .Item(13, i6).Value = Format(CDate(DS.Tables("Stock_G").Rows(i6)!Date1.ToString), "dd/MM/yyyy")
                    .Item(14, i6).Value = Format(CDate(DS.Tables("Stock_G").Rows(i6)!Date2.ToString), "dd/MM/yyyy")
                Next
                .RowCount = .RowCount + 50
                DS.Tables("Stock_G").Clear()
            End With
        ElseIf Index = 3 Then
            ' These are the same steps again for DG3, with DG_Size(3) and rows whose VAT is 2.
            With DG3
                For iCol% = 0 To 14
                    .Columns(iCol).HeaderText = Caption2_List.Items(iCol)
                Next
                If Users_Check(11) = False Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If
                For iRow% = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                DG_Size(3)
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [VAT] = 2 And [TypeE] = '' Order By [Num]", "Stock_G", DS)
                For iRow% = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount = .RowCount + 1
                    i6 = i6 + 1
                    .Rows(i6).HeaderCell.Value = (i6 + 1).ToString
                    .Item(0, i6).Value = DS.Tables("Stock_G").Rows(i6)!Stock.ToString
                    .Item(1, i6).Value = DS.Tables("Stock_G").Rows(i6)!SGroup.ToString
                    .Item(2, i6).Value = DS.Tables("Stock_G").Rows(i6)!Code.ToString
                    .Item(3, i6).Value = DS.Tables("Stock_G").Rows(i6)!Name.ToString
                    .Item(4, i6).Value = DS.Tables("Stock_G").Rows(i6)!BarCode.ToString
                    If Users_Check(11) = True Then
                        .Item(5, i6).Value = DS.Tables("Stock_G").Rows(i6)!Serial.ToString
                        .Item(6, i6).Value = DS.Tables("Stock_G").Rows(i6)!Mensure.ToString
                        .Item(7, i6).Value = DS.Tables("Stock_G").Rows(i6)!Color.ToString
                        .Item(8, i6).Value = DS.Tables("Stock_G").Rows(i6)!Qty.ToString
                        .Item(9, i6).Value = DS.Tables("Stock_G").Rows(i6)!Type.ToString
                    Else
                        .Item(5, i6).Value = DS.Tables("Stock_G").Rows(i6)!Mensure.ToString
                        .Item(6, i6).Value = DS.Tables("Stock_G").Rows(i6)!Color.ToString
                        .Item(7, i6).Value = DS.Tables("Stock_G").Rows(i6)!Serial.ToString
                        .Item(8, i6).Value = DS.Tables("Stock_G").Rows(i6)!Type.ToString
                        .Item(9, i6).Value = DS.Tables("Stock_G").Rows(i6)!Qty.ToString
                    End If
                    .Item(10, i6).Value = DS.Tables("Stock_G").Rows(i6)!UPrice.ToString
                    .Item(11, i6).Value = DS.Tables("Stock_G").Rows(i6)!Total.ToString
                    .Item(12, i6).Value = DS.Tables("Stock_G").Rows(i6)!Note.ToString
                    .Item(13, i6).Value = Format(CDate(DS.Tables("Stock_G").Rows(i6)!Date1.ToString), "dd/MM/yyyy")
                    .Item(14, i6).Value = Format(CDate(DS.Tables("Stock_G").Rows(i6)!Date2.ToString), "dd/MM/yyyy")
                Next
                .RowCount = .RowCount + 50
                DS.Tables("Stock_G").Clear()
            End With
        End If
    End Sub
End Class
