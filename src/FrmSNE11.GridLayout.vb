' Lays out and fills the form's grids. Auto_Size first calls Get_Fields, then fits the form inside
' FrmMain and moves or stretches each control by how much the form grew. DG_Size sets DG's column
' widths from Width_List and hides columns according to Users_Check and Users_CheckL. Ref(1)
' reloads DG from Stock_G for NumRec, and any other index reloads DG2 from ACC_E for NumQ.
' Get_Fields must fill Width_List and Caption2_List before DG_Size or Ref read them, and every
' method skips failing lines through On Error Resume Next.
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The old size is saved before the new one is set, so H and W hold only the growth. For
    ''' example, a form 800 wide set to 1200 gives W = 400: right-edge controls move 400 and middle
    ''' controls move 200.
    ''' </summary>
    Private Sub Auto_Size()
        ' Any failing line is skipped and the rest still runs, so a missing control or form leaves
        ' the other controls resized.
        On Error Resume Next
        Get_Fields()
        Dim H, W As Integer
        Me.Top = 20
        Me.Left = 20
        W = Me.Width
        H = Me.Height
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        ' The deltas are taken after the new size is applied. If the form ends up smaller than its
        ' design size, H and W are negative and controls shrink or move up and left.
        H = Me.Height - H
        W = Me.Width - W
        GroupBox2.Width = GroupBox2.Width + W
        GroupBox3.Width = GroupBox3.Width + W
        GroupBox4.Width = GroupBox4.Width + W
        GroupBox3.Top = GroupBox3.Top + H
        ' W / 2 is a Double, and assigning it to an Integer property rounds to even. For example,
        ' W = 401 gives 200.5, which becomes 200.
        SName.Width = SName.Width + W / 2
        Label9.Left = Label9.Left + W / 2
        CCode.Left = CCode.Left + W / 2
        Customer.Left = Customer.Left + W / 2
        Customer.Width = Customer.Width + W / 2
        Label40.Left = Label40.Left + W / 2
        SMoney.Left = SMoney.Left + W / 2
        Label39.Left = Label39.Left + W / 2
        RMoney.Left = RMoney.Left + W / 2
        SolM.Left = SolM.Left + W / 2
        Label1.Left = Label1.Left + W / 2
        TSale.Left = TSale.Left + W / 2
        Label10.Left = Label10.Left + W
        Discount.Left = Discount.Left + W
        Label13.Left = Label13.Left + W
        Label12.Left = Label12.Left + W
        PayTime.Left = PayTime.Left + W
        Label14.Left = Label14.Left + W
        SP.Left = SP.Left + W
        Audit.Left = Audit.Left + W
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + W
        ' The grid takes all the growth in both directions, so the buttons and totals below it
        ' move down by H to stay beneath it.
        DG.Width = DG.Width + W
        DG.Height = DG.Height + H
        CmdRef.Top = CmdRef.Top + H
        CmdFields.Top = CmdFields.Top + H
        CmdXls.Top = CmdXls.Top + H
        CmdXls1.Top = CmdXls1.Top + H
        CmdQty.Top = CmdQty.Top + H
        CmdFind.Top = CmdFind.Top + H
        CmdCMoney.Top = CmdCMoney.Top + H
        CmdDel.Top = CmdDel.Top + H
        CmdPast.Top = CmdPast.Top + H
        CmdCut.Top = CmdCut.Top + H
        CmdCopy.Top = CmdCopy.Top + H
        CmdInsert.Top = CmdInsert.Top + H
        CmdCDiscount.Top = CmdCDiscount.Top + H

        CmdRef.Left = CmdRef.Left + W
        CmdFields.Left = CmdFields.Left + W
        CmdXls.Left = CmdXls.Left + W
        CmdXls1.Left = CmdXls1.Left + W
        CmdQty.Left = CmdQty.Left + W
        CmdFind.Left = CmdFind.Left + W
        CmdCMoney.Left = CmdCMoney.Left + W
        CmdDel.Left = CmdDel.Left + W
        CmdPast.Left = CmdPast.Left + W
        CmdCut.Left = CmdCut.Left + W
        CmdCopy.Left = CmdCopy.Left + W
        CmdInsert.Left = CmdInsert.Left + W
        CmdCDiscount.Left = CmdCDiscount.Left + W

        Total.Top = Total.Top + H
        SumNum.Top = SumNum.Top + H
        SumLines.Top = SumLines.Top + H
        SumKg.Top = SumKg.Top + H
        Label15.Left = Label15.Left + W
        Balance.Left = Balance.Left + W
        Note.Width = Note.Width + W

        CmdPrint.Top = CmdPrint.Top + H
        CmdNew.Top = CmdNew.Top + H
        CmdSave.Top = CmdSave.Top + H
        CmdBillPrint.Top = CmdBillPrint.Top + H
        CmdExit.Top = CmdExit.Top + H

        ' CmdBillPrint and CmdExit moved down above but do not move right, so they keep their
        ' horizontal place.
        CmdPrint.Left = CmdPrint.Left + W
        CmdSave.Left = CmdSave.Left + W
        CmdNew.Left = CmdNew.Left + W
    End Sub

    ''' <summary>
    ''' CCel_Size applies the stored widths first. After that, permissions only hide columns, so a
    ''' hidden column keeps its width if it is shown again.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG
            CCel_Size(DG, Width_List)
            If Users_Check(11) Then
                If Users_Check(7) = False Then .Columns(5).Visible = False
                If Users_Check(25) = False Then .Columns(6).Visible = False
                If Users_Check(26) = False Then .Columns(7).Visible = False
            Else                '------------------------------------------------Permissions of Columns
                ' The mapping 5←6, 6←7, 7←5, 8←9, 9←8 matches the header and value swap in Ref, so
                ' each column keeps the width of the field it actually shows in this layout.
                .Columns(5).Width = Width_List.Items(6)
                .Columns(6).Width = Width_List.Items(7)
                .Columns(7).Width = Width_List.Items(5)
                .Columns(8).Width = Width_List.Items(9)
                .Columns(9).Width = Width_List.Items(8)
                If Users_Check(25) = False Then .Columns(5).Visible = False
                If Users_Check(26) = False Then .Columns(6).Visible = False
            End If
            If Users_Check(20) = False Then .Columns(10).Visible = False
            If Users_Check(17) = False Then .Columns(11).Visible = False
            ' Column 14 is also hidden when its configured width is 0, even if the permission
            ' allows it.
            If Users_Check(17) = False Or Width_List.Items(14) = 0 Then .Columns(14).Visible = False
            If Users_Check(8) = False Then .Columns(4).Visible = False
            If Users_Check(16) = False Then .Columns(15).Visible = False
            If Users_Check(6) = False Then .Columns(16).Visible = False
            If Users_Check(6) = False Then .Columns(17).Visible = False
            If Users_CheckL(16) = False Then .Columns(18).Visible = False
            If Users_Check(27) = False Then .Columns(19).Visible = False
            ' Column 19 fills whatever width the visible columns leave, which absorbs the extra
            ' grid width added by Auto_Size.
            .Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub

    ''' <summary>
    ''' The four lists are cleared before Read_Records refills them, so repeated calls do not append
    ''' duplicates. Str is passed empty and 105 is passed as it stands.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim Str As String = ""
        Read_Records(Str, Field_List, Caption1_List, Caption2_List, Width_List, 105)
    End Sub

    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        ' CRow starts at -1, so the first increment makes it 0. It indexes both the grid row and
        ' the DataTable row, which stay aligned because one grid row is added per data row.
        Dim CRow As Integer = -1
        Dim I As Integer
        If Index = 1 Then
            With DG
                ' Headers 0 to 17 take Caption2_List in order. When Users_Check(11) is false,
                ' headers 5 to 9 are then overwritten with the swapped captions.
                For I = 0 To 17
                    .Columns(I).HeaderText = Caption2_List.Items(I)
                Next
                If Users_Check(11) = False Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If
                ' The loop bound is evaluated once at the start, so removing index 0 that many
                ' times walks through every row that existed before the reload.
                For I = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                ' DG_Size runs after the old rows are cleared and before new rows are added.
                DG_Size()
                ' Only rows whose TypeE is empty, for record NumRec, are loaded, ordered by Num.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
                For I = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount = .RowCount + 1
                    CRow = CRow + 1
                    ' The row header shows a 1-based line number, so the first row displays 1.
                    .Rows(CRow).HeaderCell.Value = (CRow + 1).ToString
                    .Item(0, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Stock").ToString
                    .Item(1, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("SGroup").ToString
                    .Item(2, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Code").ToString
                    .Item(3, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Name").ToString
                    .Item(4, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("BarCode").ToString
                    ' Users_Check(11) decides which columns receive Serial, Mensure, Color, Qty
                    ' and Type. This must match the headers set above and the widths chosen in
                    ' DG_Size.
                    If Users_Check(11) Then
                        .Item(5, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Serial").ToString
                        .Item(6, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Mensure").ToString
                        .Item(7, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Color").ToString
                        .Item(8, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Qty").ToString
                        .Item(9, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Type").ToString
                    Else
                        .Item(5, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Mensure").ToString
                        .Item(6, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Color").ToString
                        .Item(7, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Serial").ToString
                        .Item(8, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Type").ToString
                        .Item(9, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Qty").ToString
                    End If
                    .Item(10, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Discount").ToString
                    .Item(11, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("VAT").ToString
                    .Item(12, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("UPrice").ToString
                    .Item(13, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Total").ToString
                    .Item(14, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("TVAT").ToString
                    .Item(15, CRow).Value = DS.Tables("Stock_G").Rows(CRow)("Note").ToString
                    ' The stored text is parsed with CDate and shown as dd/MM/yyyy. If the text
                    ' cannot be parsed, the cell is left unset and the loop continues.
                    .Item(16, CRow).Value = Format(CDate(DS.Tables("Stock_G").Rows(CRow)("Date1").ToString), "dd/MM/yyyy")
                    .Item(17, CRow).Value = Format(CDate(DS.Tables("Stock_G").Rows(CRow)("Date2").ToString), "dd/MM/yyyy")
                    If Users_Check(11) Then
                        ' Read_Balance is given the cells that hold Mensure, Color and Type in
                        ' this layout. In the other layout an empty string stands where Type goes.
                        If Users_CheckL(16) Then .Item(18, CRow).Value = Read_Balance(.Item(2, CRow).Value, .Item(0, CRow).Value, .Item(6, CRow).Value, .Item(7, CRow).Value, .Item(9, CRow).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) Then .Item(18, CRow).Value = Read_Balance(.Item(2, CRow).Value, .Item(0, CRow).Value, .Item(5, CRow).Value, .Item(6, CRow).Value, "", Pay.Text)
                    End If
                    .Item(19, CRow).Value = Read_NameE(.Item(2, CRow).Value, .Item(9, CRow).Value)
                    .Item(20, CRow).Value = tKg
                Next
                ' Fifty blank rows are appended after the loaded data so further lines can be
                ' typed in.
                .RowCount = .RowCount + 50
                ' The Stock_G rows in DS are cleared once they have been copied into the grid.
                DS.Tables("Stock_G").Clear()
            End With
        Else
            With DG2
                For I = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                ' This branch mirrors the DG branch for ACC_E rows of record NumQ, with no header
                ' or width setup.
                Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                For I = 1 To DS.Tables("ACC_E").Rows.Count
                    .RowCount = .RowCount + 1
                    CRow = CRow + 1
                    .Item(0, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("Maden").ToString
                    .Item(1, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("Daen").ToString
                    .Item(2, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("Code").ToString
                    .Item(3, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("Name").ToString
                    .Item(4, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("Note").ToString
                    .Item(5, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("SNumDoc").ToString
                    ' Money and SolM are shown only when Money differs from SMoney.Text, otherwise
                    ' both are left blank. The comparison is on text, so "100" equal to "100"
                    ' blanks them, while "100.00" against "100" still shows them.
                    If DS.Tables("ACC_E").Rows(CRow)("Money").ToString <> SMoney.Text Then
                        .Item(6, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("Money").ToString
                        .Item(7, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("SolM").ToString
                    Else
                        .Item(6, CRow).Value = ""
                        .Item(7, CRow).Value = ""
                    End If
                    .Item(8, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("RMoney").ToString
                    .Item(9, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("NumDoc").ToString
                    .Item(10, CRow).Value = DS.Tables("ACC_E").Rows(CRow)("NumInv").ToString
                Next
                .RowCount = .RowCount + 50
                DS.Tables("ACC_E").Clear()
            End With
        End If
    End Sub
End Class
