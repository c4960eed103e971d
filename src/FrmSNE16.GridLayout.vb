' Builds the item grid DG for the current document. Get_Fields fills the field, caption and width
' lists through Read_Records. Ref then labels the headers from Caption2_List, empties DG, calls
' DG_Size to apply widths and visibility, and loads the matching Stock_G rows into the cells.
' Users_Check(11) chooses one of two orders for columns 5 to 9, and the caption, width and value
' code each apply that same order. Get_Fields must therefore run before Ref, because both Ref and
' DG_Size read the lists by index.
Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies widths from Width_List and hides columns according to the user flags. With
    ''' Users_Check(11) off, columns 5 to 9 take widths 6, 7, 5, 9 and 8, the same permutation Ref
    ''' uses for captions and values, so each width follows its field. Columns 10, 11 and 14 are
    ''' always hidden, but Ref still writes their values.
    ''' </summary>
    Private Sub DG_Size()
        ' Any failing step, such as a missing column or width entry, is skipped and the remaining
        ' settings still run.
        On Error Resume Next
        Dim DG_Show As DataGridView = DG
        Call CCel_Size(DG, Width_List)
        If Users_Check(11) = True Then
            If Users_Check(7) = False Then DG_Show.Columns(5).Visible = False
            If Users_Check(25) = False Then DG_Show.Columns(6).Visible = False
            If Users_Check(26) = False Then DG_Show.Columns(7).Visible = False
        Else
            DG_Show.Columns(5).Width = Width_List.Items(6)
            DG_Show.Columns(6).Width = Width_List.Items(7)
            DG_Show.Columns(7).Width = Width_List.Items(5)
            DG_Show.Columns(8).Width = Width_List.Items(9)
            DG_Show.Columns(9).Width = Width_List.Items(8)
            If Users_Check(25) = False Then DG_Show.Columns(5).Visible = False
            If Users_Check(26) = False Then DG_Show.Columns(6).Visible = False
        End If
        If Users_Check(8) = False Then DG_Show.Columns(4).Visible = False
        If Users_Check(16) = False Then DG_Show.Columns(15).Visible = False 'เลขที่เอกสาร
        If Users_Check(6) = False Then DG_Show.Columns(16).Visible = False 'วันที่สั่งซื้อ
        If Users_Check(6) = False Then DG_Show.Columns(17).Visible = False 'วันที่คาดว่าจะมา
        If Users_CheckL(16) = False Then DG_Show.Columns(18).Visible = False 'ยอดคงเหลือ
        If Users_Check(27) = False Then DG_Show.Columns(19).Visible = False 'รายละเอียด
        ' Column 19 takes whatever width is left after the fixed-width columns.
        DG_Show.Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        DG_Show.Columns(10).Visible = False
        DG_Show.Columns(11).Visible = False
        DG_Show.Columns(14).Visible = False

        DG_Show = Nothing
    End Sub

    Private Sub Get_Fields()
        On Error Resume Next
        ' The four lists are emptied first so Read_Records fills them from index 0. Ref reads
        ' header text from Caption2_List and DG_Size reads widths from Width_List, both by
        ' position.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim SQL As String = ""
        Call Read_Records(SQL, Field_List, Caption1_List, Caption2_List, Width_List, 105)
    End Sub
    Private Sub Ref()
        On Error Resume Next
        Dim i, j As Integer
        Dim Y As Integer = -1
        With DG
            ' Headers 0 to 17 take captions in list order, and columns 18 to 20 keep their own.
            ' With Users_Check(11) off, columns 5 to 9 are relabelled below with the same
            ' permutation DG_Size uses for widths.
            For i = 0 To 17
                .Columns(i).HeaderText = Caption2_List.Items(i)
            Next
            If Users_Check(11) = False Then 'แบ่งตามยี่ห้อ
                .Columns(5).HeaderText = Caption2_List.Items(6)
                .Columns(6).HeaderText = Caption2_List.Items(7)
                .Columns(7).HeaderText = Caption2_List.Items(5)
                .Columns(8).HeaderText = Caption2_List.Items(9)
                .Columns(9).HeaderText = Caption2_List.Items(8)
            End If

            'ลบแถว ..................................................................................................................
            For j = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            Call DG_Size()

            'อัพเข้า DG
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            ' Y starts at -1 and is raised before use, so it equals i - 1: the grid row and the
            ' source row share one zero-based index. The row header shows Y + 1, so source row 0
            ' is shown as 1.
            For i = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount += 1
                Y += 1
                .Rows(Y).HeaderCell.Value = (Y + 1).ToString
                .Item(0, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Stock").ToString
                .Item(1, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("SGroup").ToString
                .Item(2, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Code").ToString

                .Item(3, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Name").ToString
                .Item(4, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("BarCode").ToString
                If Users_Check(11) = True Then 'แบ่งตามยี่ห้อ
                    .Item(5, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Serial").ToString
                    .Item(6, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Mensure").ToString
                    .Item(7, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Color").ToString
                    .Item(8, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Qty").ToString
                    .Item(9, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Type").ToString
                Else
                    .Item(5, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Mensure").ToString
                    .Item(6, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Color").ToString
                    .Item(7, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Serial").ToString
                    .Item(8, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Type").ToString
                    .Item(9, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Qty").ToString
                End If

                .Item(10, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Discount").ToString
                .Item(11, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("VAT").ToString
                .Item(12, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("UPrice").ToString
                .Item(13, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Total").ToString
                .Item(14, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("TVAT").ToString
                .Item(15, Y).Value = DS.Tables("Stock_G").Rows(Y).Item("Note").ToString
                ' Date1 and Date2 are parsed and shown as dd/MM/yyyy, the same form PSetCellValue
                ' writes from TDate. If a value cannot be parsed, the statement is skipped and the
                ' new cell stays blank.
                .Item(16, Y).Value = Format(CDate(DS.Tables("Stock_G").Rows(Y).Item("Date1").ToString), "dd/MM/yyyy")
                .Item(17, Y).Value = Format(CDate(DS.Tables("Stock_G").Rows(Y).Item("Date2").ToString), "dd/MM/yyyy")
                If Users_Check(11) = True Then
                    ' Read_Balance receives the code, the stock and the two columns that hold
                    ' Mensure and Color in this layout. It also receives the Type column 9, or an
                    ' empty string in the other layout.
                    If Users_CheckL(16) = True Then .Item(18, Y).Value = Read_Balance(.Item(2, Y).Value, .Item(0, Y).Value, .Item(6, Y).Value, .Item(7, Y).Value, .Item(9, Y).Value, Pay.Text) 'ยอดคงเหลือ
                Else
                    If Users_CheckL(16) = True Then .Item(18, Y).Value = Read_Balance(.Item(2, Y).Value, .Item(0, Y).Value, .Item(5, Y).Value, .Item(6, Y).Value, "", Pay.Text) 'ยอดคงเหลือ
                End If
                ' The Type column passed here is 9 or 8, depending on the layout.
                .Item(19, Y).Value = Read_NameE(.Item(2, Y).Value, If(Users_Check(11) = True, .Item(9, Y).Value, .Item(8, Y).Value)) 'รายละเอียด
                ' Every loaded row gets the same tKg value.
                .Item(20, Y).Value = tKg
            Next
            ' Fifty blank rows are added after the loaded ones for new entries.
            .RowCount += 50

            ' The table is emptied so the next load into "Stock_G" starts with no rows.
            DS.Tables("Stock_G").Clear()
        End With
    End Sub

End Class
