' Lays out the item grid and fills it with the lines of the current record. Get_Fields loads
' column fields, captions and widths into hidden lists. DG_Size applies the widths and hides
' columns according to user checks. Ref sets the headers, clears the grid, calls DG_Size and loads
' the Stock_G lines for NumRec. When Users_Check(11) is false, columns 5 to 9 take a different
' order, and headers, widths and cell values are all swapped the same way; errors in these methods
' are skipped and the next line runs.
Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

    Private Sub DG_Size()
        On Error Resume Next
        With DG
            CCel_Size(DG, Width_List)
            If Users_Check(11) = True Then
                If Users_Check(7) = False Then .Columns(5).Visible = False
                If Users_Check(25) = False Then .Columns(6).Visible = False
                If Users_Check(26) = False Then .Columns(7).Visible = False
            Else
                ' Without Users_Check(11), columns 5 to 9 hold Mensure, Color, Serial, Type and
                ' Qty instead of Serial, Mensure, Color, Qty and Type, so each width is taken from
                ' the list position of that field.
                .Columns(5).Width = Width_List.Items(6)
                .Columns(6).Width = Width_List.Items(7)
                .Columns(7).Width = Width_List.Items(5)
                .Columns(8).Width = Width_List.Items(9)
                .Columns(9).Width = Width_List.Items(8)
                If Users_Check(25) = False Then .Columns(5).Visible = False
                If Users_Check(26) = False Then .Columns(6).Visible = False
            End If
            If Users_Check(8) = False Then .Columns(4).Visible = False
            If Users_Check(16) = False Then .Columns(15).Visible = False
            If Users_Check(6) = False Then .Columns(16).Visible = False
            If Users_Check(6) = False Then .Columns(17).Visible = False
            If Users_CheckL(16) = False Then .Columns(18).Visible = False
            If Users_Check(27) = False Then .Columns(19).Visible = False
            ' Column 19 fills whatever width the other columns leave. Columns 10, 11 and 14, which
            ' Ref fills with Discount, VAT and TVAT, are always hidden.
            .Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(10).Visible = False
            .Columns(11).Visible = False
            .Columns(14).Visible = False
        End With
    End Sub

    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim Str As String = ""
        ' Read_Records refills the four cleared lists, which Ref and DG_Size then read by column
        ' index.
        Read_Records(Str, Field_List, Caption1_List, Caption2_List, Width_List, 5)
    End Sub

    Private Sub Ref()
        On Error Resume Next
        Dim x As Integer = -1
        Dim i, k As Integer
        With DG
            For i = 0 To 17
                .Columns(i).HeaderText = Caption2_List.Items(i)
            Next
            If Users_Check(11) = False Then
                .Columns(5).HeaderText = Caption2_List.Items(6)
                .Columns(6).HeaderText = Caption2_List.Items(7)
                .Columns(7).HeaderText = Caption2_List.Items(5)
                .Columns(8).HeaderText = Caption2_List.Items(9)
                .Columns(9).HeaderText = Caption2_List.Items(8)
            End If
            ' Removing row 0 once per existing row empties the grid before reloading.
            For k = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            DG_Size()
            ' Only this record's Stock_G lines with an empty TypeE are shown, in Num order, and
            ' NumRec goes into the query as it stands.
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            For i = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount = .RowCount + 1
                x = x + 1
                ' x is the zero-based row and table index, and the row header shows x + 1.
                .Rows(x).HeaderCell.Value = (x + 1).ToString
                .Item(0, x).Value = DS.Tables("Stock_G").Rows(x).Item("Stock").ToString
                .Item(1, x).Value = DS.Tables("Stock_G").Rows(x).Item("SGroup").ToString
                .Item(2, x).Value = DS.Tables("Stock_G").Rows(x).Item("Code").ToString
                .Item(3, x).Value = DS.Tables("Stock_G").Rows(x).Item("Name").ToString
                .Item(4, x).Value = DS.Tables("Stock_G").Rows(x).Item("BarCode").ToString
                If Users_Check(11) = True Then
                    .Item(5, x).Value = DS.Tables("Stock_G").Rows(x).Item("Serial").ToString
                    .Item(6, x).Value = DS.Tables("Stock_G").Rows(x).Item("Mensure").ToString
                    .Item(7, x).Value = DS.Tables("Stock_G").Rows(x).Item("Color").ToString
                    .Item(8, x).Value = DS.Tables("Stock_G").Rows(x).Item("Qty").ToString
                    .Item(9, x).Value = DS.Tables("Stock_G").Rows(x).Item("Type").ToString
                Else
                    .Item(5, x).Value = DS.Tables("Stock_G").Rows(x).Item("Mensure").ToString
                    .Item(6, x).Value = DS.Tables("Stock_G").Rows(x).Item("Color").ToString
                    .Item(7, x).Value = DS.Tables("Stock_G").Rows(x).Item("Serial").ToString
                    .Item(8, x).Value = DS.Tables("Stock_G").Rows(x).Item("Type").ToString
                    .Item(9, x).Value = DS.Tables("Stock_G").Rows(x).Item("Qty").ToString
                End If
                .Item(10, x).Value = DS.Tables("Stock_G").Rows(x).Item("Discount").ToString
                .Item(11, x).Value = DS.Tables("Stock_G").Rows(x).Item("VAT").ToString
                .Item(12, x).Value = DS.Tables("Stock_G").Rows(x).Item("UPrice").ToString
                .Item(13, x).Value = DS.Tables("Stock_G").Rows(x).Item("Total").ToString
                .Item(14, x).Value = DS.Tables("Stock_G").Rows(x).Item("TVAT").ToString
                .Item(15, x).Value = DS.Tables("Stock_G").Rows(x).Item("Note").ToString
                .Item(16, x).Value = Format(CDate(DS.Tables("Stock_G").Rows(x).Item("Date1").ToString), "yyyy/MM/dd")
                .Item(17, x).Value = Format(CDate(DS.Tables("Stock_G").Rows(x).Item("Date2").ToString), "yyyy/MM/dd")
                'Available balance
                If Users_Check(11) = True Then
                    ' The balance in column 18 is computed only when Users_CheckL(16) is set. It
                    ' uses the code, stock, measure, color, type (empty without Users_Check(11))
                    ' and Pay.Text.
                    If Users_CheckL(16) = True Then .Item(18, x).Value = Read_Balance(.Item(2, x).Value, .Item(0, x).Value, .Item(6, x).Value, .Item(7, x).Value, .Item(9, x).Value, Pay.Text)
                Else
                    If Users_CheckL(16) = True Then .Item(18, x).Value = Read_Balance(.Item(2, x).Value, .Item(0, x).Value, .Item(5, x).Value, .Item(6, x).Value, "", Pay.Text)
                End If
                ' Column 19 comes from Read_NameE with the code and the type column, 9 or 8 by
                ' layout. tKg is not set in this method, so column 20 gets whatever value it holds
                ' after that call.
                .Item(19, x).Value = Read_NameE(.Item(2, x).Value, If(Users_Check(11) = True, .Item(9, x).Value, .Item(8, x).Value))
                .Item(20, x).Value = tKg
            Next
            ' Fifty blank rows follow the loaded lines for new entries, and clearing the table
            ' leaves DS empty for the next read.
            .RowCount = .RowCount + 50
            DS.Tables("Stock_G").Clear()
        End With
    End Sub
End Class
