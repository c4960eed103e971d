' Lays out and fills the DG grid of FrmSNA5. Auto_Size calls Get_Fields to load the field, caption
' and width lists, then stretches the form to the main window and moves or widens each control by
' the size change. DG_Size applies the stored widths and hides columns according to the
' Users_Check and Users_CheckL flags. Ref sets headers from Caption2_List, calls DG_Size, then
' loads the Stock_G lines of record NumRec into rows. Users_Check(11) picks one of two orders for
' columns 5 to 9, and the header, width and data code all follow the same choice.
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

    Private Sub Auto_Size()
        ' On Error Resume Next skips any failing step, so one bad control does not stop the rest
        ' of the layout.
        On Error Resume Next
        Dim XW, XH As Integer
        Call Get_Fields()
        Me.Top = 20
        Me.Left = 20
        ' The old size is kept so that XW and XH become the change in size, and every control
        ' below is shifted from its designed place by that change.
        XW = Me.Width
        XH = Me.Height
        ' The targets are 40 smaller than the main window, which matches the 20-pixel offsets set
        ' just above.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        ' Change Me.Size
        XH = Me.Height - XH
        ' Example: if the form grows from 800 to 1000 wide, XW is 200. Right-hand controls then
        ' move 200, and the centre controls move or widen by 100.
        XW = Me.Width - XW

        GroupBox2.Width = GroupBox2.Width + XW
        GroupBox3.Width = GroupBox3.Width + XW
        GroupBox4.Width = GroupBox4.Width + XW

        ' GroupBox3 moves down by the whole height change, so it stays at the bottom edge.
        GroupBox3.Top = GroupBox3.Top + XH

        Label11.Left = Label11.Left + XW
        SCode.Left = SCode.Left + XW
        ' XW / 2 is a Double division, and assigning it to an Integer property rounds it. A change
        ' of 201 gives 100.5, which banker's rounding turns into 100.
        SName.Left = SName.Left + XW / 2
        SName.Width = SName.Width + XW / 2
        Label9.Left = Label9.Left + XW / 2
        CCode.Left = CCode.Left + XW / 2
        Customer.Width = Customer.Width + XW / 2

        Label6.Left = Label6.Left + XW
        SDate.Left = SDate.Left + XW

        Label4.Left = Label4.Left + XW
        Pay.Left = Pay.Left + XW
        Label7.Left = Label7.Left + XW
        TPay.Left = TPay.Left + XW

        Label40.Left = Label40.Left + XW / 2
        SMoney.Left = SMoney.Left + XW / 2
        Label39.Left = Label39.Left + XW / 2
        RMoney.Left = RMoney.Left + XW / 2
        SolM.Left = SolM.Left + XW / 2
        Label1.Left = Label1.Left + XW / 2
        TSale.Left = TSale.Left + XW / 2

        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + XW

        ' DG takes both the width and the height change, so the grid absorbs the extra space.
        DG.Width = DG.Width + XW
        DG.Height = DG.Height + XH

        ' The buttons under the grid move down and right with it.
        CmdRef.Top = CmdRef.Top + XH
        CmdFields.Top = CmdFields.Top + XH
        CmdXls.Top = CmdXls.Top + XH
        CmdXls1.Top = CmdXls1.Top + XH
        CmdQty.Top = CmdQty.Top + XH
        CmdFind.Top = CmdFind.Top + XH
        CmdCMoney.Top = CmdCMoney.Top + XH
        CmdDel.Top = CmdDel.Top + XH
        CmdPast.Top = CmdPast.Top + XH
        CmdCut.Top = CmdCut.Top + XH
        CmdCopy.Top = CmdCopy.Top + XH
        CmdInsert.Top = CmdInsert.Top + XH
        CmdCDiscount.Top = CmdCDiscount.Top + XH

        CmdRef.Left = CmdRef.Left + XW
        CmdFields.Left = CmdFields.Left + XW
        CmdXls.Left = CmdXls.Left + XW
        CmdXls1.Left = CmdXls1.Left + XW
        CmdQty.Left = CmdQty.Left + XW
        CmdFind.Left = CmdFind.Left + XW
        CmdCMoney.Left = CmdCMoney.Left + XW
        CmdDel.Left = CmdDel.Left + XW
        CmdPast.Left = CmdPast.Left + XW
        CmdCut.Left = CmdCut.Left + XW
        CmdCopy.Left = CmdCopy.Left + XW
        CmdInsert.Left = CmdInsert.Left + XW
        CmdCDiscount.Left = CmdCDiscount.Left + XW

        Total.Top = Total.Top + XH
        SumNum.Top = SumNum.Top + XH
        SumLines.Top = SumLines.Top + XH
        SumKg.Top = SumKg.Top + XH

        Label20.Left = Label20.Left + XW
        SolH.Left = SolH.Left + XW
        Label17.Left = Label17.Left + XW
        Note.Width = Note.Width + XW

        ' CmdExit is moved down only, so its left position stays as designed.
        CmdPrint.Top = CmdPrint.Top + XH
        CmdNew.Top = CmdNew.Top + XH
        CmdSave.Top = CmdSave.Top + XH
        CmdInv.Top = CmdInv.Top + XH
        CmdExit.Top = CmdExit.Top + XH

        CmdPrint.Left = CmdPrint.Left + XW
        CmdSave.Left = CmdSave.Left + XW
        CmdInv.Left = CmdInv.Left + XW
        CmdNew.Left = CmdNew.Left + XW
    End Sub
    ''' <summary>
    ''' Sets column widths from Width_List through CCel_Size, then hides each column whose
    ''' permission flag is off.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG
            Call CCel_Size(DG, Width_List)
            If Users_Check(11) = True Then
                If Users_Check(7) = False Then .Columns.Item(5).Visible = False
                If Users_Check(25) = False Then .Columns.Item(6).Visible = False
                If Users_Check(26) = False Then .Columns.Item(7).Visible = False
            Else
                ' In this layout columns 5 to 9 hold Mensure, Color, Serial, Type and Qty, so the
                ' widths are remapped. Column 5 takes item 6, column 7 takes item 5, and items 8
                ' and 9 swap, matching the headers Ref sets.
                .Columns.Item(5).Width = Width_List.Items.Item(6)
                .Columns.Item(6).Width = Width_List.Items.Item(7)
                .Columns.Item(7).Width = Width_List.Items.Item(5)
                .Columns.Item(8).Width = Width_List.Items.Item(9)
                .Columns.Item(9).Width = Width_List.Items.Item(8)


                ' Flags 25 and 26 follow Mensure and Color. They hide columns 5 and 6 here, and
                ' columns 6 and 7 in the other layout.
                If Users_Check(25) = False Then .Columns.Item(5).Visible = False
                If Users_Check(26) = False Then .Columns.Item(6).Visible = False
            End If
            If Users_Check(20) = False Then .Columns.Item(10).Visible = False
            If Users_Check(17) = False Then .Columns.Item(11).Visible = False
            ' Column 14 is also hidden when its stored width is 0.
            If (Users_Check(17) = False) Or (Width_List.Items.Item(14) = 0) Then .Columns.Item(14).Visible = False

            If Users_Check(8) = False Then .Columns.Item(4).Visible = False
            If Users_Check(16) = False Then .Columns.Item(15).Visible = False

            If Users_Check(6) = False Then .Columns.Item(16).Visible = False
            If Users_Check(6) = False Then .Columns.Item(17).Visible = False
            ' This is the same Users_CheckL(16) flag that Ref tests before it computes column 18
            ' balances.
            If Users_CheckL(16) = False Then .Columns.Item(18).Visible = False
            If Users_Check(27) = False Then .Columns.Item(19).Visible = False


            ' Column 19 fills whatever width the other columns leave.
            .Columns.Item(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub
    Private Sub Get_Fields()
        On Error Resume Next
        Dim Fld As String
        ' The four lists are cleared so that they hold only what this one read returns.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Fld = ""
        Call Read_Records(Fld, Field_List, Caption1_List, Caption2_List, Width_List, 5)
    End Sub
    Private Sub Ref()
        On Error Resume Next
        Dim II As Integer
        Dim I, IJ As Integer
        ' II starts at -1 and is raised once per record, so it is both the grid row index and the
        ' DS row index.
        II = -1

        With DG
            ' Only headers 0 to 17 come from Caption2_List, and later columns keep their designed
            ' text.
            For I = 0 To 17
                .Columns.Item(I).HeaderText = Caption2_List.Items.Item(I)
            Next
            If Users_Check(11) = False Then
                .Columns.Item(5).HeaderText = Caption2_List.Items.Item(6)
                .Columns.Item(6).HeaderText = Caption2_List.Items.Item(7)
                .Columns.Item(7).HeaderText = Caption2_List.Items.Item(5)
                .Columns.Item(8).HeaderText = Caption2_List.Items.Item(9)
                .Columns.Item(9).HeaderText = Caption2_List.Items.Item(8)
            End If

            ' The For limit is read once, so removing row 0 that many times empties the grid.
            For IJ = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            Call DG_Size()
            ' The filter TypeE = '' leaves out the 'X' lines that CmdInv_Click writes for gathered
            ' items.
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = ''" & " Order By [Num]", "Stock_G", DS)
            For IJ = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount = .RowCount + 1
                II = II + 1
                ' Row headers are 1-based, so DS row 0 shows as 1.
                .Rows.Item(II).HeaderCell.Value = (II + 1).ToString
                .Item(0, II).Value = DS.Tables("Stock_G").Rows(II).Item("Stock").ToString
                .Item(1, II).Value = DS.Tables("Stock_G").Rows(II).Item("SGroup").ToString
                .Item(2, II).Value = DS.Tables("Stock_G").Rows(II).Item("Code").ToString
                .Item(3, II).Value = DS.Tables("Stock_G").Rows(II).Item("Name").ToString
                .Item(4, II).Value = DS.Tables("Stock_G").Rows(II).Item("BarCode").ToString
                If Users_Check(11) = True Then
                    .Item(5, II).Value = DS.Tables("Stock_G").Rows(II).Item("Serial").ToString
                    .Item(6, II).Value = DS.Tables("Stock_G").Rows(II).Item("Mensure").ToString
                    .Item(7, II).Value = DS.Tables("Stock_G").Rows(II).Item("Color").ToString
                    .Item(8, II).Value = DS.Tables("Stock_G").Rows(II).Item("Qty").ToString
                    .Item(9, II).Value = DS.Tables("Stock_G").Rows(II).Item("Type").ToString
                Else
                    .Item(5, II).Value = DS.Tables("Stock_G").Rows(II).Item("Mensure").ToString
                    .Item(6, II).Value = DS.Tables("Stock_G").Rows(II).Item("Color").ToString
                    .Item(7, II).Value = DS.Tables("Stock_G").Rows(II).Item("Serial").ToString
                    .Item(8, II).Value = DS.Tables("Stock_G").Rows(II).Item("Type").ToString
                    .Item(9, II).Value = DS.Tables("Stock_G").Rows(II).Item("Qty").ToString
                End If
                .Item(10, II).Value = DS.Tables("Stock_G").Rows(II).Item("Discount").ToString
                .Item(11, II).Value = DS.Tables("Stock_G").Rows(II).Item("VAT").ToString
                .Item(12, II).Value = DS.Tables("Stock_G").Rows(II).Item("UPrice").ToString
                .Item(13, II).Value = DS.Tables("Stock_G").Rows(II).Item("Total").ToString
                .Item(14, II).Value = DS.Tables("Stock_G").Rows(II).Item("TVAT").ToString
                .Item(15, II).Value = DS.Tables("Stock_G").Rows(II).Item("Note").ToString
                ' If Date1 is not a valid date, CDate fails and On Error Resume Next leaves the
                ' cell unset while the row continues.
                .Item(16, II).Value = Format(CDate(DS.Tables("Stock_G").Rows(II).Item("Date1").ToString), "yyyy/MM/dd")
                .Item(17, II).Value = Format(CDate(DS.Tables("Stock_G").Rows(II).Item("Date2").ToString), "yyyy/MM/dd")
                If Users_Check(11) = True Then
                    If Users_CheckL(16) = True Then
                        ' In this layout the code, stock, Mensure (6), Color (7) and Type (9)
                        ' columns are passed to Read_Balance.
                        .Item(18, II).Value = Read_Balance(.Item(2, II).Value, .Item(0, II).Value, _
                                                           .Item(6, II).Value, .Item(7, II).Value, .Item(9, II).Value, Pay.Text)
                    End If
                Else
                    If Users_CheckL(16) = True Then
                        .Item(18, II).Value = Read_Balance(.Item(2, II).Value, .Item(0, II).Value, _
                                                           .Item(5, II).Value, .Item(6, II).Value, "", Pay.Text)
                    End If
                End If

                ' Column 9 holds Type in the Users_Check(11) layout and Qty in the other one.
                .Item(19, II).Value = Read_NameE(.Item(2, II).Value, .Item(9, II).Value)

                ' tKg is not assigned in this loop, so each row gets whatever value it holds at
                ' that moment.
                .Item(20, II).Value = tKg
            Next
            ' Fifty blank rows are added for entry. CmdInv_Click skips any row whose code cell is
            ' empty.
            .RowCount = .RowCount + 50
            ' The Stock_G table in DS is emptied before any later read.
            DS.Tables("Stock_G").Clear()

        End With
    End Sub
End Class
