' Rebuilds one of three item grids (DG1, DG2 or DG3, picked by Index 1 to 3) from the Stock_G rows
' of the current record NumRec. Each grid takes the rows whose VAT is 0, 1 or 2 respectively and
' whose TypeE is empty. Each branch sets column captions from Caption2_List, deletes the existing
' rows and calls DG_Size with the grid number. It then loads the query into the Stock_G table of
' the shared DS dataset, copies each row's fields into cells as text, appends 50 blank rows and
' empties the table again. Users_Check(11) decides how columns 5 to 9 are ordered, and captions
' and data are reordered together; an Index outside 1 to 3 does nothing.
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    Private Sub Ref(ByVal Index As Integer)
        ' A statement that raises an error is skipped and execution carries on with the next one,
        ' so one bad field leaves that cell unchanged and the reload still finishes.
        On Error Resume Next
        Dim J As Integer, I As Integer, X As Integer, K1 As Integer, K2 As Integer, K3 As Integer, B As Integer, C As Integer, K As Integer
        Dim Str2 As String, N As Integer
        ' L1 starts at -1 and is incremented before each use, so it always holds the zero-based
        ' index of both the grid row and the source row being copied.
        Dim [Type] As Integer = 0, L1 As Integer = -1, DG As DataGridView, Stock_V As Boolean
        ' Index = 1
        If Index = 1 Then
            DG = DG1
            ' Captions 0 to 14 go straight onto columns 0 to 14; this default order may be partly
            ' rearranged just below.
            For J = 0 To 14
                DG.Columns.Item(J).HeaderText = Caption2_List.Items(J)
            Next
            ' In the false layout the captions for columns 5 to 9 are permuted: column 5 gets
            ' caption 6, 6 gets 7, 7 gets 5, 8 gets 9 and 9 gets 8. This matches the Mensure,
            ' Color, Serial, Type, Qty order written by the Else branch of the fill loop.
            If Not Users_Check(11) Then
                DG.Columns.Item(5).HeaderText = Caption2_List.Items(6)
                DG.Columns.Item(6).HeaderText = Caption2_List.Items(7)
                DG.Columns.Item(7).HeaderText = Caption2_List.Items(5)
                DG.Columns.Item(8).HeaderText = Caption2_List.Items(9)
                DG.Columns.Item(9).HeaderText = Caption2_List.Items(8)
            End If
            ' The upper bound is fixed when the loop starts, so removing row 0 once per original
            ' row empties the grid: with 5 rows, whatever is currently first is removed five
            ' times.
            For I = 0 To DG.RowCount - 1
                DG.Rows.RemoveAt(0)
            Next
            ' Called after the grid has been emptied and before any rows are added.
            Call DG_Size(1)
            ' NumRec is concatenated into the SQL text; VAT = 0 selects the rows for this first
            ' grid, and Num sets their order on screen.
            READ_TO_DATASET("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [VAT] = 0 And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            If Stock_V = True Then [Type] = 1
            For I = 1 To DS.Tables("Stock_G").Rows.Count
                ' Grows the grid by one row so that index L1 exists before its cells are written.
                DG.RowCount = DG.RowCount + 1
                L1 = L1 + 1 : DG.Rows.Item(L1).HeaderCell.Value = (L1 + 1).ToString

                DG.Item(0, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Stock").ToString
                DG.Item(1, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("SGroup").ToString
                DG.Item(2, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Code").ToString
                DG.Item(3, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Name").ToString
                DG.Item(4, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("BarCode").ToString
                ' The true layout writes Serial, Mensure, Color, Qty and Type into columns 5 to 9;
                ' the false layout writes Mensure, Color, Serial, Type and Qty, in step with the
                ' captions set above.
                If Users_Check(11) Then
                    DG.Item(5, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Serial").ToString
                    DG.Item(6, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Mensure").ToString
                    DG.Item(7, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Color").ToString
                    DG.Item(8, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Qty").ToString
                    DG.Item(9, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Type").ToString
                Else
                    DG.Item(5, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Mensure").ToString
                    DG.Item(6, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Color").ToString
                    DG.Item(7, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Serial").ToString
                    DG.Item(8, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Type").ToString
                    DG.Item(9, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Qty").ToString
                End If
                DG.Item(10, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("UPrice").ToString
                DG.Item(11, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Total").ToString
                DG.Item(12, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Note").ToString
                ' The stored value is turned into text, parsed back with CDate and reformatted as
                ' four-digit year, two-digit month and two-digit day separated by slashes; if
                ' parsing fails the error is skipped and the new cell stays empty.
                DG.Item(13, L1).Value = Format(CDate(DS.Tables("Stock_G").Rows(L1).Item("Date1").ToString), "yyyy/MM/dd")
                DG.Item(14, L1).Value = Format(CDate(DS.Tables("Stock_G").Rows(L1).Item("Date2").ToString), "yyyy/MM/dd")
            Next
            ' Fifty empty rows follow the loaded ones, so a record with 4 items leaves 54 rows in
            ' the grid.
            DG.RowCount = DG.RowCount + 50
            ' The cells now hold string copies, so emptying the shared table does not change what
            ' the grid shows.
            DS.Tables("Stock_G").Clear()
            ' Releases only the local reference; the grid itself stays on the form.
            DG = Nothing
            ' Index = 2
        ElseIf Index = 2 Then
            ' Same steps as the first branch, applied to DG2.
            DG = DG2
            For J = 0 To 14
                DG.Columns.Item(J).HeaderText = Caption2_List.Items(J)
            Next
            If Not Users_Check(11) Then
                DG.Columns.Item(5).HeaderText = Caption2_List.Items(6)
                DG.Columns.Item(6).HeaderText = Caption2_List.Items(7)
                DG.Columns.Item(7).HeaderText = Caption2_List.Items(5)
                DG.Columns.Item(8).HeaderText = Caption2_List.Items(9)
                DG.Columns.Item(9).HeaderText = Caption2_List.Items(8)
            End If
            For I = 0 To DG.RowCount - 1
                DG.Rows.RemoveAt(0)
            Next
            Call DG_Size(2)
            ' Only the VAT filter (1 here) differs from the first branch's query.
            READ_TO_DATASET("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [VAT] = 1 And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            If Stock_V = True Then [Type] = 1
            For I = 1 To DS.Tables("Stock_G").Rows.Count
                DG.RowCount = DG.RowCount + 1
                L1 = L1 + 1 : DG.Rows.Item(L1).HeaderCell.Value = (L1 + 1).ToString
                DG.Item(0, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Stock").ToString
                DG.Item(1, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("SGroup").ToString
                DG.Item(2, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Code").ToString
                DG.Item(3, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Name").ToString
                DG.Item(4, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("BarCode").ToString
                If Users_Check(11) Then
                    DG.Item(5, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Serial").ToString
                    DG.Item(6, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Mensure").ToString
                    DG.Item(7, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Color").ToString
                    DG.Item(8, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Qty").ToString
                    DG.Item(9, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Type").ToString
                Else
                    DG.Item(5, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Mensure").ToString
                    DG.Item(6, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Color").ToString
                    DG.Item(7, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Serial").ToString
                    DG.Item(8, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Type").ToString
                    DG.Item(9, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Qty").ToString
                End If
                DG.Item(10, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("UPrice").ToString
                DG.Item(11, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Total").ToString
                DG.Item(12, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Note").ToString
                DG.Item(13, L1).Value = Format(CDate(DS.Tables("Stock_G").Rows(L1).Item("Date1").ToString), "yyyy/MM/dd")
                DG.Item(14, L1).Value = Format(CDate(DS.Tables("Stock_G").Rows(L1).Item("Date2").ToString), "yyyy/MM/dd")
            Next
            DG.RowCount = DG.RowCount + 50
            DS.Tables("Stock_G").Clear()
            DG = Nothing
            ' Index = 3
        ElseIf Index = 3 Then
            ' Same steps again, applied to DG3.
            DG = DG3
            For J = 0 To 14
                DG.Columns.Item(J).HeaderText = Caption2_List.Items(J)
            Next
            If Not Users_Check(11) Then
                DG.Columns.Item(5).HeaderText = Caption2_List.Items(6)
                DG.Columns.Item(6).HeaderText = Caption2_List.Items(7)
                DG.Columns.Item(7).HeaderText = Caption2_List.Items(5)
                DG.Columns.Item(8).HeaderText = Caption2_List.Items(9)
                DG.Columns.Item(9).HeaderText = Caption2_List.Items(8)
            End If
            For I = 0 To DG.RowCount - 1
                DG.Rows.RemoveAt(0)
            Next
            Call DG_Size(3)
            ' Rows with VAT = 2 fill the third grid.
            READ_TO_DATASET("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [VAT] = 2 And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            If Stock_V = True Then [Type] = 1
            For I = 1 To DS.Tables("Stock_G").Rows.Count
                DG.RowCount = DG.RowCount + 1
                L1 = L1 + 1 : DG.Rows.Item(L1).HeaderCell.Value = (L1 + 1).ToString
                DG.Item(0, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Stock").ToString
                DG.Item(1, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("SGroup").ToString
                DG.Item(2, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Code").ToString
                DG.Item(3, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Name").ToString
                DG.Item(4, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("BarCode").ToString
                If Users_Check(11) Then
                    DG.Item(5, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Serial").ToString
                    DG.Item(6, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Mensure").ToString
                    DG.Item(7, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Color").ToString
                    DG.Item(8, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Qty").ToString
                    DG.Item(9, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Type").ToString
                Else
                    DG.Item(5, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Mensure").ToString
                    DG.Item(6, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Color").ToString
                    DG.Item(7, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Serial").ToString
                    DG.Item(8, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Type").ToString
                    DG.Item(9, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Qty").ToString
                End If
                DG.Item(10, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("UPrice").ToString
                DG.Item(11, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Total").ToString
                DG.Item(12, L1).Value = DS.Tables("Stock_G").Rows(L1).Item("Note").ToString
                DG.Item(13, L1).Value = Format(CDate(DS.Tables("Stock_G").Rows(L1).Item("Date1").ToString), "yyyy/MM/dd")
                DG.Item(14, L1).Value = Format(CDate(DS.Tables("Stock_G").Rows(L1).Item("Date2").ToString), "yyyy/MM/dd")
            Next
            ' Fifty blank rows are appended here as well.
            DG.RowCount = DG.RowCount + 50
            DS.Tables("Stock_G").Clear()
            DG = Nothing
        End If
    End Sub

End Class
