' Lays out and fills the entry form's grids. Auto_Size first reloads the field, caption and width
' lists through Get_Fields, then stretches the form to the main window and moves or widens each
' control by the size change. Ref(1) sets DG's headers from Caption2_List, empties the grid,
' applies DG_Size's widths and visibility, and copies the Stock_G rows for NumRec into it. Any
' other index copies the ACC_E rows for NumQ into DG2 instead. The Users_Check(11) flag picks one
' of two orders for columns 5 to 9, and headers, widths and cell values all follow that same
' order.
Partial Public Class FrmSNE14
    Inherits System.Windows.Forms.Form

    '******************************** Auto_Size ********************************
    Private Sub Auto_Size()
        ' With error resumption on, a control that fails to move is skipped and the rest of the
        ' layout still runs.
        On Error Resume Next
        ' The field, caption and width lists are reloaded before any layout, so later DG_Size and
        ' Ref calls read fresh values.
        Get_Fields()
        Me.Top = 20 : Me.Left = 20
        Dim dy As Integer
        ' The old size is kept so that each control can be shifted by how much the form grew, not
        ' set to absolute positions.
        Dim dX As Integer = Me.Width
        dy = Me.Height
        ' The target size is the main window less a 40-pixel margin. For example, a main toolbar
        ' 1240 wide gives a form width of 1200.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        ' The growth values can be negative if the form was larger than the main window. In that
        ' case every shift below moves controls up or left.
        dy = Me.Height - dy
        dX = Me.Width - dX

        ' The group boxes take the full horizontal growth, so they stay flush with the form's
        ' right edge.
        GroupBox2.Width = GroupBox2.Width + dX
        GroupBox3.Width = GroupBox3.Width + dX
        GroupBox4.Width = GroupBox4.Width + dX

        ' Only GroupBox3 moves down. It sits below the grid, which takes up the vertical growth.
        GroupBox3.Top = GroupBox3.Top + dy

        ' Fields in the middle band move by half the growth. With dX = 200, SName gains 100 in
        ' width and Customer moves right by 100. An odd dX gives a fractional Double, which is
        ' rounded when it is stored back into the Integer property.
        SName.Width = SName.Width + dX / 2
        Label9.Left = Label9.Left + dX / 2
        Customer.Left = Customer.Left + dX / 2
        Customer.Width = Customer.Width + dX / 2
        Label40.Left = Label40.Left + dX / 2
        SMoney.Left = SMoney.Left + dX / 2
        Label39.Left = Label39.Left + dX / 2
        RMoney.Left = RMoney.Left + dX / 2
        SolM.Left = SolM.Left + dX / 2
        Label1.Left = Label1.Left + dX / 2
        TSale.Left = TSale.Left + dX / 2

        ' Controls on the right edge move by the full growth, so their gap to the right border
        ' stays the same.
        Label10.Left = Label10.Left + dX
        Discount.Left = Discount.Left + dX
        Label13.Left = Label13.Left + dX
        Label12.Left = Label12.Left + dX
        PayTime.Left = PayTime.Left + dX
        Label14.Left = Label14.Left + dX
        SP.Left = SP.Left + dX
        Audit.Left = Audit.Left + dX
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + dX

        ' The grid absorbs both the width and the height growth. That is why the buttons and
        ' totals below are shifted down by dy.
        DG.Width = DG.Width + dX
        DG.Height = DG.Height + dy

        ' The command buttons keep their distance from the bottom edge, and in the next block from
        ' the right edge.
        CmdRef.Top = CmdRef.Top + dy
        CmdFields.Top = CmdFields.Top + dy
        CmdXls.Top = CmdXls.Top + dy
        CmdXls1.Top = CmdXls1.Top + dy
        CmdQty.Top = CmdQty.Top + dy
        CmdFind.Top = CmdFind.Top + dy
        CmdCMoney.Top = CmdCMoney.Top + dy
        CmdDel.Top = CmdDel.Top + dy
        CmdPast.Top = CmdPast.Top + dy
        CmdCut.Top = CmdCut.Top + dy
        CmdCopy.Top = CmdCopy.Top + dy
        CmdInsert.Top = CmdInsert.Top + dy
        CmdCDiscount.Top = CmdCDiscount.Top + dy

        CmdRef.Left = CmdRef.Left + dX
        CmdFields.Left = CmdFields.Left + dX
        CmdXls.Left = CmdXls.Left + dX
        CmdXls1.Left = CmdXls1.Left + dX
        CmdQty.Left = CmdQty.Left + dX
        CmdFind.Left = CmdFind.Left + dX
        CmdCMoney.Left = CmdCMoney.Left + dX
        CmdDel.Left = CmdDel.Left + dX
        CmdPast.Left = CmdPast.Left + dX
        CmdCut.Left = CmdCut.Left + dX
        CmdCopy.Left = CmdCopy.Left + dX
        CmdInsert.Left = CmdInsert.Left + dX
        CmdCDiscount.Left = CmdCDiscount.Left + dX

        ' The totals move down only; their horizontal position stays fixed.
        Total.Top = Total.Top + dy
        SumNum.Top = SumNum.Top + dy
        SumLines.Top = SumLines.Top + dy
        SumKg.Top = SumKg.Top + dy

        Label15.Left = Label15.Left + dX
        Balance.Left = Balance.Left + dX
        Note.Width = Note.Width + dX

        ' CmdExit is moved down with the others, but it gets no horizontal shift in the block that
        ' follows.
        CmdPrint.Top = CmdPrint.Top + dy
        CmdNew.Top = CmdNew.Top + dy
        CmdSave.Top = CmdSave.Top + dy
        CmdExit.Top = CmdExit.Top + dy

        CmdPrint.Left = CmdPrint.Left + dX
        CmdSave.Left = CmdSave.Left + dX
        CmdNew.Left = CmdNew.Left + dX
    End Sub
    '***************************** DG_Size *****************************
    Private Sub DG_Size()
        On Error Resume Next
        With DG
            ' Module7.CCel_Size is given the grid and the width list, and runs before the
            ' per-column changes, which then override it for columns 5 to 9.
            Module7.CCel_Size(DG, Width_List)
            ' With the flag set, columns 5 to 9 hold Serial, Mensure, Color, Qty and Type.
            ' Otherwise they hold Mensure, Color, Serial, Type and Qty.
            If Users_Check(11) = True Then
                ' In this order, flag 25 hides the Mensure column and flag 26 hides the Color
                ' column, the same fields as in the other branch.
                If Users_Check(7) = False Then .Columns(5).Visible = False
                If Users_Check(25) = False Then .Columns(6).Visible = False
                If Users_Check(26) = False Then .Columns(7).Visible = False
            Else
                ' Width_List is indexed in the flag-set order, so each width is read from the
                ' index of the field now shown there. For example, column 5 (Mensure) takes entry
                ' 6.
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
            ' Both date columns, 16 and 17, are governed by the same flag 6.
            If Users_Check(6) = False Then .Columns(16).Visible = False
            If Users_Check(6) = False Then .Columns(17).Visible = False
            ' Column 18 is the balance column. Ref only computes it when this same
            ' Users_CheckL(16) flag is set.
            If Users_CheckL(16) = False Then .Columns(18).Visible = False
            If Users_Check(27) = False Then .Columns(19).Visible = False

            ' The last visible text column, 19, takes up any spare width.
            .Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            ' Columns 10, 11 and 14 (Discount, VAT and TVAT in Ref) are always hidden, but their
            ' values are still kept in the cells.
            .Columns(10).Visible = False
            .Columns(11).Visible = False
            .Columns(14).Visible = False
        End With
    End Sub
#Region "*********************** Get_Fields **********************"

    Private Sub Get_Fields()
        On Error Resume Next
        ' The lists are emptied first, so a repeated call starts from empty lists.
        Field_List.Items.Clear() : Width_List.Items.Clear() : Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        Dim Table As String = "" : Read_Records(Table, Field_List, Caption1_List, Caption2_List, Width_List, 105)
    End Sub
#End Region
#Region "*********************** Ref **********************"

    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        ' i is the zero-based grid row index. It starts at -1 because it is incremented before
        ' each row is written.
        Dim i As Integer = -1
        If Index = 1 Then
            With DG

                ' Headers for columns 0 to 17 come straight from Caption2_List. Columns 18 and up
                ' keep their existing headers.
                For j As Integer = 0 To 17
                    .Columns(j).HeaderText = Caption2_List.Items(j)
                Next j
                ' This reorders the captions for columns 5 to 9 the same way DG_Size reorders
                ' their widths.
                If Users_Check(11) = False Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If
                ' The upper bound is evaluated once, so this loop removes the first row as many
                ' times as there were rows at the start.
                For z As Integer = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next

                ' Widths and visibility are applied after the clear and before the refill.
                DG_Size()

                ' Only Stock_G lines of this document whose TypeE is empty are loaded, in Num
                ' order.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)

                For j As Integer = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount = .RowCount + 1
                    i = i + 1
                    ' The row header shows a one-based line number, so grid row 0 displays 1.
                    .Rows(i).HeaderCell.Value = (i + 1).ToString
                    .Item(0, i).Value = DS.Tables("Stock_G").Rows(i)("Stock").ToString
                    .Item(1, i).Value = DS.Tables("Stock_G").Rows(i)("SGroup").ToString
                    .Item(2, i).Value = DS.Tables("Stock_G").Rows(i)("Code").ToString
                    .Item(3, i).Value = DS.Tables("Stock_G").Rows(i)("Name").ToString
                    .Item(4, i).Value = DS.Tables("Stock_G").Rows(i)("BarCode").ToString
                    ' Cell values are written in the same flag-dependent order as the headers set
                    ' above.
                    If Users_Check(11) = True Then
                        .Item(5, i).Value = DS.Tables("Stock_G").Rows(i)("Serial").ToString
                        .Item(6, i).Value = DS.Tables("Stock_G").Rows(i)("Mensure").ToString
                        .Item(7, i).Value = DS.Tables("Stock_G").Rows(i)("Color").ToString
                        .Item(8, i).Value = DS.Tables("Stock_G").Rows(i)("Qty").ToString
                        .Item(9, i).Value = DS.Tables("Stock_G").Rows(i)("Type").ToString
                    Else
                        .Item(5, i).Value = DS.Tables("Stock_G").Rows(i)("Mensure").ToString
                        .Item(6, i).Value = DS.Tables("Stock_G").Rows(i)("Color").ToString
                        .Item(7, i).Value = DS.Tables("Stock_G").Rows(i)("Serial").ToString
                        .Item(8, i).Value = DS.Tables("Stock_G").Rows(i)("Type").ToString
                        .Item(9, i).Value = DS.Tables("Stock_G").Rows(i)("Qty").ToString
                    End If
                    .Item(10, i).Value = DS.Tables("Stock_G").Rows(i)("Discount").ToString
                    .Item(11, i).Value = DS.Tables("Stock_G").Rows(i)("VAT").ToString
                    .Item(12, i).Value = DS.Tables("Stock_G").Rows(i)("UPrice").ToString
                    .Item(13, i).Value = DS.Tables("Stock_G").Rows(i)("Total").ToString
                    .Item(14, i).Value = DS.Tables("Stock_G").Rows(i)("TVAT").ToString
                    .Item(15, i).Value = DS.Tables("Stock_G").Rows(i)("Note").ToString
                    ' Each date is parsed from its text and shown as day/month/year. A value that
                    ' does not parse leaves the cell unset because of error resumption.
                    .Item(16, i).Value = Format(CDate(DS.Tables("Stock_G").Rows(i)("Date1").ToString), "dd/MM/yyyy")
                    .Item(17, i).Value = Format(CDate(DS.Tables("Stock_G").Rows(i)("Date2").ToString), "dd/MM/yyyy")
                    ' The stock balance takes the item code, the stock in column 0, and the
                    ' Mensure, Color and Type cells for this layout. The other layout has no Type
                    ' column, so it passes an empty string.
                    If Users_Check(11) = True Then
                        If Users_CheckL(16) = True Then .Item(18, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) = True Then .Item(18, i).Value = Read_Balance(.Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, "", Pay.Text)
                    End If

                    ' Column 19 is filled from the item code and whatever column 9 holds in the
                    ' current layout.
                    .Item(19, i).Value = Read_NameE(.Item(2, i).Value, .Item(9, i).Value)
                    .Item(20, i).Value = tKg
                Next j

                ' Fifty blank rows are added after the loaded lines to leave room for new entry.
                .RowCount = .RowCount + 50
                ' The loaded table is emptied once its rows have been copied into the grid.
                DS.Tables("Stock_G").Clear()
            End With
        Else
            ' Any Index other than 1 reloads DG2 from ACC_E for NumQ. Its rows get no header
            ' numbering.
            With DG2
                For z As Integer = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                For j As Integer = 1 To DS.Tables("ACC_E").Rows.Count
                    .RowCount = .RowCount + 1
                    i = i + 1
                    .Item(0, i).Value = DS.Tables("ACC_E").Rows(i)("Maden").ToString
                    .Item(1, i).Value = DS.Tables("ACC_E").Rows(i)("Daen").ToString
                    .Item(2, i).Value = DS.Tables("ACC_E").Rows(i)("Code").ToString
                    .Item(3, i).Value = DS.Tables("ACC_E").Rows(i)("Name").ToString
                    .Item(4, i).Value = DS.Tables("ACC_E").Rows(i)("Note").ToString
                    .Item(5, i).Value = DS.Tables("ACC_E").Rows(i)("SNumDoc").ToString
                    ' The amount and SolM are shown only when Money differs, as exact text, from
                    ' the form's SMoney field. When they match, both cells are left blank.
                    If DS.Tables("ACC_E").Rows(i)("Money").ToString <> SMoney.Text Then
                        .Item(6, i).Value = DS.Tables("ACC_E").Rows(i)("Money").ToString
                        .Item(7, i).Value = DS.Tables("ACC_E").Rows(i)("SolM").ToString
                    Else
                        .Item(6, i).Value = "" : .Item(7, i).Value = ""
                    End If
                    .Item(8, i).Value = DS.Tables("ACC_E").Rows(i)("RMoney").ToString
                    .Item(9, i).Value = DS.Tables("ACC_E").Rows(i)("NumDoc").ToString
                    .Item(10, i).Value = DS.Tables("ACC_E").Rows(i)("NumInv").ToString
                Next j

                ' As with DG, 50 spare blank rows follow the loaded ones.
                .RowCount = .RowCount + 50
                DS.Tables("ACC_E").Clear()
            End With
        End If
    End Sub
#End Region
End Class
