' Sizes this form to the main window and moves its controls by the change in size, then loads the
' grid settings and fills the grids. Auto_Size calls Get_Fields first, so the field, caption and
' width lists are loaded before DG_Size and Ref read them. Ref(1) sets the headers, clears DG,
' applies DG_Size and then copies Stock_G rows into it; any other index fills DG2 from ACC_E
' instead. Users_Check(11) chooses the order of DG columns 5 to 9, and the headers, widths,
' visibility and cell values all follow that same choice. Every routine uses On Error Resume Next,
' so a failing statement is skipped and the next one runs.
Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The old size is saved before the form is stretched to the main window less a 40-pixel
    ''' margin, and the difference is then added to the controls. For example, an 800-wide form and
    ''' a 1240-wide ToolStrip1 give a new width of 1200 and W = 400: right-side controls move 400
    ''' and centred ones move 200.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Dim W, H As Integer
        ' Reloads the lists that DG_Size and Ref read, so each layout starts from fresh settings.
        Get_Fields()
        Me.Top = 20 : Me.Left = 20
        W = Me.Width : H = Me.Height
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        ' H and W now hold the growth, which is new size minus old size, and can be negative if
        ' the main window is smaller than the form.
        H = Me.Height - H : W = Me.Width - W

        ' The group boxes stretch by the full width growth, and only GroupBox3 also drops by the
        ' height growth.
        GroupBox2.Width = GroupBox2.Width + W
        GroupBox3.Width = GroupBox3.Width + W
        GroupBox4.Width = GroupBox4.Width + W

        GroupBox3.Top = GroupBox3.Top + H

        ' Controls shifted by W stay pinned to the right edge, and those shifted by W / 2 keep
        ' their place near the centre. W / 2 is floating division, rounded back to an integer on
        ' assignment.
        Label11.Left = Label11.Left + W : SCode.Left = SCode.Left + W
        SName.Left = SName.Left + W / 2 : SName.Width = SName.Width + W / 2

        Label9.Left = Label9.Left + W / 2 : CCode.Left = CCode.Left + W / 2
        Customer.Width = Customer.Width + W / 2

        Label6.Left = Label6.Left + W : SDate.Left = SDate.Left + W
        Label4.Left = Label4.Left + W : Pay.Left = Pay.Left + W
        Label7.Left = Label7.Left + W : TPay.Left = TPay.Left + W

        Label40.Left = Label40.Left + W / 2 : SMoney.Left = SMoney.Left + W / 2
        Label39.Left = Label39.Left + W / 2 : RMoney.Left = RMoney.Left + W / 2
        SolM.Left = SolM.Left + W / 2
        Label1.Left = Label1.Left + W / 2 : TSale.Left = TSale.Left + W / 2
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + W

        ' The grid takes all the growth in both directions, so the buttons and totals beneath it
        ' move down by H.
        DG.Width = DG.Width + W
        DG.Height = DG.Height + H

        ' These buttons move down and right by the full growth, which keeps them at the lower
        ' right corner.
        CmdRef.Top = CmdRef.Top + H : CmdFields.Top = CmdFields.Top + H
        CmdXls.Top = CmdXls.Top + H : CmdXls1.Top = CmdXls1.Top + H
        CmdQty.Top = CmdQty.Top + H
        CmdFind.Top = CmdFind.Top + H : CmdCMoney.Top = CmdCMoney.Top + H
        CmdDel.Top = CmdDel.Top + H : CmdPast.Top = CmdPast.Top + H
        CmdCut.Top = CmdCut.Top + H : CmdCopy.Top = CmdCopy.Top + H
        CmdInsert.Top = CmdInsert.Top + H : CmdCDiscount.Top = CmdCDiscount.Top + H

        CmdRef.Left = CmdRef.Left + W : CmdFields.Left = CmdFields.Left + W
        CmdXls.Left = CmdXls.Left + W : CmdXls1.Left = CmdXls1.Left + W
        CmdQty.Left = CmdQty.Left + W
        CmdFind.Left = CmdFind.Left + W : CmdCMoney.Left = CmdCMoney.Left + W
        CmdDel.Left = CmdDel.Left + W : CmdPast.Left = CmdPast.Left + W
        CmdCut.Left = CmdCut.Left + W : CmdCopy.Left = CmdCopy.Left + W
        CmdInsert.Left = CmdInsert.Left + W : CmdCDiscount.Left = CmdCDiscount.Left + W

        ' The totals line sits under the grid, so it only moves down.
        Total.Top = Total.Top + H : SumNum.Top = SumNum.Top + H
        SumLines.Top = SumLines.Top + H : SumKg.Top = SumKg.Top + H

        Label20.Left = Label20.Left + W : SolH.Left = SolH.Left + W
        Label19.Left = Label19.Left + W : SolOther.Left = SolOther.Left + W
        Label24.Left = Label24.Left + W : SolD.Left = SolD.Left + W
        Label21.Left = Label21.Left + W : SolPay.Left = SolPay.Left + W
        Label18.Left = Label18.Left + W : SalesMan.Left = SalesMan.Left + W

        Label17.Left = Label17.Left + W : Note.Width = Note.Width + W

        CmdPrint.Top = CmdPrint.Top + H : CmdNew.Top = CmdNew.Top + H
        CmdSave.Top = CmdSave.Top + H : CmdInv.Top = CmdInv.Top + H
        CmdBillPrint.Top = CmdBillPrint.Top + H : CmdExit.Top = CmdExit.Top + H

        CmdPrint.Left = CmdPrint.Left + W : CmdSave.Left = CmdSave.Left + W
        CmdInv.Left = CmdInv.Left + W : CmdNew.Left = CmdNew.Left + W
    End Sub
    ''' <summary>
    ''' Applies the stored widths through CCel_Size, then hides columns by user flag. In the swapped
    ''' layout (Users_Check(11) false), column 5 takes width entry 6, and so on. This matches Ref,
    ''' which puts Mensure, Color, Serial, Type and Qty in columns 5 to 9 instead of Serial,
    ''' Mensure, Color, Qty and Type. Flag 25 therefore hides Mensure and flag 26 hides Color in
    ''' either layout.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        Call CCel_Size(DG, Width_List)

        If Users_Check(11) = True Then
            If Users_Check(7) = False Then DG.Columns(5).Visible = False
            If Users_Check(25) = False Then DG.Columns(6).Visible = False
            If Users_Check(26) = False Then DG.Columns(7).Visible = False
        Else
            DG.Columns(5).Width = Width_List.Items(6)
            DG.Columns(6).Width = Width_List.Items(7)
            DG.Columns(7).Width = Width_List.Items(5)
            DG.Columns(8).Width = Width_List.Items(9)
            DG.Columns(9).Width = Width_List.Items(8)

            If Users_Check(25) = False Then DG.Columns(5).Visible = False
            If Users_Check(26) = False Then DG.Columns(6).Visible = False
        End If

        If Users_Check(8) = False Then DG.Columns(4).Visible = False
        If Users_Check(16) = False Then DG.Columns(15).Visible = False
        If Users_Check(6) = False Then DG.Columns(16).Visible = False
        If Users_Check(6) = False Then DG.Columns(17).Visible = False
        If Users_CheckL(16) = False Then DG.Columns(18).Visible = False
        If Users_Check(27) = False Then DG.Columns(19).Visible = False
        ' Column 19, filled by Read_NameE in Ref, takes up whatever width is left.
        DG.Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' Columns 10, 11 and 14 are hidden in every case, even though Ref still fills them with
        ' Discount, VAT and TVAT.
        DG.Columns(10).Visible = False : DG.Columns(11).Visible = False : DG.Columns(14).Visible = False
    End Sub
    Private Sub Get_Fields()
        On Error Resume Next
        ' The lists are cleared first so that a repeated call replaces their contents rather than
        ' appending to them.
        Field_List.Items.Clear() : Width_List.Items.Clear()
        Caption1_List.Items.Clear() : Caption2_List.Items.Clear()
        Dim SSq As String = ""
        Read_Records(SSq, Field_List, Caption1_List, Caption2_List, Width_List, 5)
    End Sub
    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        Dim I As Integer = -1
        If Index = 1 Then
            With DG
                ' Headers 0 to 17 come from Caption2_List, and the columns after 17 keep their
                ' designer headers.
                For J As Integer = 0 To 17
                    .Columns(J).HeaderText = Caption2_List.Items.Item(J)
                Next
                If Users_Check(11) = False Then
                    .Columns(5).HeaderText = Caption2_List.Items.Item(6)
                    .Columns(6).HeaderText = Caption2_List.Items.Item(7)
                    .Columns(7).HeaderText = Caption2_List.Items.Item(5)
                    .Columns(8).HeaderText = Caption2_List.Items.Item(9)
                    .Columns(9).HeaderText = Caption2_List.Items.Item(8)
                End If
                ' The loop bound is taken once, so removing row 0 that many times empties the
                ' grid.
                For J As Integer = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                ' Widths and visibility are applied after clearing and before the new rows arrive.
                Call DG_Size()
                Dim mR As Integer
                ' Only rows of record NumRec whose TypeE is empty are read, in Num order.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
                For J As Integer = 1 To DS.Tables("Stock_G").Rows.Count
                    mR = .RowCount : .RowCount = mR + 1
                    I = I + 1 : .Rows(I).HeaderCell.Value = (I + 1).ToString
                    .Item(0, I).Value = DS.Tables("Stock_G").Rows(I).Item("Stock").ToString
                    .Item(1, I).Value = DS.Tables("Stock_G").Rows(I).Item("SGroup").ToString
                    .Item(2, I).Value = DS.Tables("Stock_G").Rows(I).Item("Code").ToString
                    .Item(3, I).Value = DS.Tables("Stock_G").Rows(I).Item("Name").ToString
                    .Item(4, I).Value = DS.Tables("Stock_G").Rows(I).Item("BarCode").ToString

                    If Users_Check(11) = True Then
                        .Item(5, I).Value = DS.Tables("Stock_G").Rows(I).Item("Serial").ToString
                        .Item(6, I).Value = DS.Tables("Stock_G").Rows(I).Item("Mensure").ToString
                        .Item(7, I).Value = DS.Tables("Stock_G").Rows(I).Item("Color").ToString
                        .Item(8, I).Value = DS.Tables("Stock_G").Rows(I).Item("Qty").ToString
                        .Item(9, I).Value = DS.Tables("Stock_G").Rows(I).Item("Type").ToString
                    Else
                        .Item(5, I).Value = DS.Tables("Stock_G").Rows(I).Item("Mensure").ToString
                        .Item(6, I).Value = DS.Tables("Stock_G").Rows(I).Item("Color").ToString
                        .Item(7, I).Value = DS.Tables("Stock_G").Rows(I).Item("Serial").ToString
                        .Item(8, I).Value = DS.Tables("Stock_G").Rows(I).Item("Type").ToString
                        .Item(9, I).Value = DS.Tables("Stock_G").Rows(I).Item("Qty").ToString
                    End If

                    .Item(10, I).Value = DS.Tables("Stock_G").Rows(I).Item("Discount").ToString
                    .Item(11, I).Value = DS.Tables("Stock_G").Rows(I).Item("VAT").ToString
                    .Item(12, I).Value = DS.Tables("Stock_G").Rows(I).Item("UPrice").ToString
                    .Item(13, I).Value = DS.Tables("Stock_G").Rows(I).Item("Total").ToString
                    .Item(14, I).Value = DS.Tables("Stock_G").Rows(I).Item("TVAT").ToString
                    .Item(15, I).Value = DS.Tables("Stock_G").Rows(I).Item("Note").ToString
                    ' If CDate fails on a date, the statement is skipped and that cell is left
                    ' empty.
                    .Item(16, I).Value = Format(CDate(DS.Tables("Stock_G").Rows(I).Item("Date1").ToString), "yyyy/MM/dd")
                    .Item(17, I).Value = Format(CDate(DS.Tables("Stock_G").Rows(I).Item("Date2").ToString), "yyyy/MM/dd")

                    ' The balance in column 18 is read only when Users_CheckL(16) is true, the
                    ' same flag DG_Size uses to hide that column. The swapped layout passes an
                    ' empty string where the other layout passes column 9.
                    If Users_Check(11) = True Then
                        If Users_CheckL(16) = True Then
                            .Item(18, I).Value = Read_Balance(.Item(2, I).Value, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Pay.Text)
                        End If
                    Else
                        If Users_CheckL(16) = True Then
                            .Item(18, I).Value = Read_Balance(.Item(2, I).Value, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, "", Pay.Text)
                        End If
                    End If

                    .Item(19, I).Value = Read_NameE(.Item(2, I).Value, .Item(9, I).Value)
                    .Item(20, I).Value = tKg
                Next
                ' Fifty spare rows are added for entry, and the Stock_G table in DS is emptied
                ' once its rows are in the grid.
                .RowCount = .RowCount + 50 : DS.Tables("Stock_G").Clear()
            End With
        Else
            With DG2
                For J As Integer = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                Dim mR As Integer
                ' DG2 gets the rows of entry NumQ from ACC_E, in Num order.
                Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                For J As Integer = 1 To DS.Tables("ACC_E").Rows.Count
                    mR = .RowCount : .RowCount = mR + 1
                    I = I + 1
                    .Item(0, I).Value = DS.Tables("ACC_E").Rows(I).Item("Maden").ToString
                    .Item(1, I).Value = DS.Tables("ACC_E").Rows(I).Item("Daen").ToString
                    .Item(2, I).Value = DS.Tables("ACC_E").Rows(I).Item("Code").ToString
                    .Item(3, I).Value = DS.Tables("ACC_E").Rows(I).Item("Name").ToString
                    .Item(4, I).Value = DS.Tables("ACC_E").Rows(I).Item("Note").ToString
                    .Item(5, I).Value = DS.Tables("ACC_E").Rows(I).Item("SNumDoc").ToString
                    ' Money and SolM are shown only when Money differs from SMoney.Text. For
                    ' example, with SMoney "150", a row whose Money is "150" shows blanks in
                    ' columns 6 and 7.
                    If DS.Tables("ACC_E").Rows(I).Item("Money").ToString <> SMoney.Text Then
                        .Item(6, I).Value = DS.Tables("ACC_E").Rows(I).Item("Money").ToString
                        .Item(7, I).Value = DS.Tables("ACC_E").Rows(I).Item("SolM").ToString
                    Else
                        .Item(6, I).Value = ""
                        .Item(7, I).Value = ""
                    End If
                    .Item(8, I).Value = DS.Tables("ACC_E").Rows(I).Item("RMoney").ToString
                    .Item(9, I).Value = DS.Tables("ACC_E").Rows(I).Item("NumDoc").ToString
                    .Item(10, I).Value = DS.Tables("ACC_E").Rows(I).Item("NumInv").ToString

                Next
                ' As with DG, 50 blank rows are added and the ACC_E table in DS is emptied.
                .RowCount = .RowCount + 50 : DS.Tables("ACC_E").Clear()
            End With
        End If
    End Sub
End Class
