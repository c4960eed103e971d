' Stretches the form to the main window and moves or widens its controls by the size gained. It
' also sets grid column widths, headers and visibility from permission flags, and loads saved
' lines into one of two grids. Auto_Size calls Get_Fields first, which refills Width_List and the
' caption lists that DG_Size and Ref later read by position. Ref(1) sets DG's headers, calls
' DG_Size, then loads the Stock_G rows for NumRec; any other index loads the ACC_E rows for NumQ
' into DG2. Users_Check(11) chooses one of two orders for columns 5 to 9, and headers, widths and
' loaded values all follow that order.
Partial Public Class FrmSNE15
    Inherits System.Windows.Forms.Form

    Private Sub Auto_Size()
        ' Under On Error Resume Next a failing statement is skipped and the rest of the layout
        ' still runs.
        On Error Resume Next
        Dim W, H As Integer

        Get_Fields()

        ' The form is placed 20 pixels from the top-left, then sized 40 pixels smaller than the
        ' main tool strip's width and the main window's height.
        Me.Top = 20
        Me.Left = 20

        ' W and H first hold the size before resizing and are then turned into the gain. For
        ' example, a form 800 wide resized to 1200 gives W = 400.
        W = Me.Width
        H = Me.Height

        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        H = Me.Height - H
        W = Me.Width - W

        GroupBox2.Width = GroupBox2.Width + W
        GroupBox3.Width = GroupBox3.Width + W
        GroupBox4.Width = GroupBox4.Width + W

        GroupBox3.Top = GroupBox3.Top + H

        ' Controls in the middle band get half the width gain, so with W = 400 they move or widen
        ' by 200. W / 2 is a Double that is rounded to even when stored in an Integer property, so
        ' W = 401 gives 200.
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

        ' Controls at the right, and the FlowLayoutPanel, shift by the full gain so their distance
        ' from the right border is kept.
        Label10.Left = Label10.Left + W
        Discount.Left = Discount.Left + W
        Label13.Left = Label13.Left + W
        Label12.Left = Label12.Left + W
        PayTime.Left = PayTime.Left + W
        Label14.Left = Label14.Left + W
        SP.Left = SP.Left + W
        Audit.Left = Audit.Left + W
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + W

        ' The grid takes the whole gain in both directions, and everything below it moves down by
        ' H.
        DG.Width = DG.Width + W
        DG.Height = DG.Height + H

        ' The grid's command buttons move down by H and right by W, so they keep their place
        ' relative to the grid's lower-right corner.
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

        ' The totals move down with the grid, Balance and its label move right, and Note widens by
        ' the full gain.
        Total.Top = Total.Top + H
        SumNum.Top = SumNum.Top + H
        SumLines.Top = SumLines.Top + H
        SumKg.Top = SumKg.Top + H
        Label15.Left = Label15.Left + W
        Balance.Left = Balance.Left + W
        Note.Width = Note.Width + W

        ' CmdBillPrint and CmdExit only move down. CmdPrint, CmdSave, CmdInv and CmdNew also move
        ' right by W.
        CmdPrint.Top = CmdPrint.Top + H
        CmdNew.Top = CmdNew.Top + H
        CmdSave.Top = CmdSave.Top + H
        CmdInv.Top = CmdInv.Top + H
        CmdBillPrint.Top = CmdBillPrint.Top + H
        CmdExit.Top = CmdExit.Top + H

        CmdPrint.Left = CmdPrint.Left + W

        CmdSave.Left = CmdSave.Left + W
        CmdInv.Left = CmdInv.Left + W
        CmdNew.Left = CmdNew.Left + W

    End Sub

    ''' <summary>
    ''' Widths come from CCel_Size and Width_List, then columns are hidden by permission flags.
    ''' Width_List must already be filled by Get_Fields.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG
            Call CCel_Size(DG, Width_List)
            ' With flag 11 set, columns 5, 6 and 7 hold Serial, Mensure and Color, which are
            ' hidden by flags 7, 25 and 26.
            If Users_Check(11) = True Then
                If Users_Check(7) = False Then
                    .Columns(5).Visible = False
                End If
                If Users_Check(25) = False Then
                    .Columns(6).Visible = False
                End If
                If Users_Check(26) = False Then
                    .Columns(7).Visible = False
                End If
            Else
                ' In the other order, columns 5 to 9 hold Mensure, Color, Serial, Type and Qty.
                ' Each column takes the width stored for that field's position in the first order,
                ' e.g. column 5 (Mensure) uses Width_List item 6. Flags 25 and 26 therefore still
                ' govern Mensure and Color, now in columns 5 and 6.
                .Columns(5).Width = Width_List.Items(6)
                .Columns(6).Width = Width_List.Items(7)
                .Columns(7).Width = Width_List.Items(5)
                .Columns(8).Width = Width_List.Items(9)
                .Columns(9).Width = Width_List.Items(8)
                If Users_Check(25) = False Then
                    .Columns(5).Visible = False
                End If
                If Users_Check(26) = False Then
                    .Columns(6).Visible = False
                End If
            End If
            If Users_Check(8) = False Then
                .Columns(4).Visible = False
            End If
            If Users_Check(16) = False Then
                .Columns(15).Visible = False
            End If
            ' Flag 6 governs both date columns, 16 and 17.
            If Users_Check(6) = False Then
                .Columns(16).Visible = False
            End If
            If Users_Check(6) = False Then
                .Columns(17).Visible = False
            End If
            ' Column 18 follows Users_CheckL(16), the same flag that decides whether Ref fills it
            ' through Read_Balance.
            If Users_CheckL(16) = False Then
                .Columns(18).Visible = False
            End If
            If Users_Check(27) = False Then
                .Columns(19).Visible = False
            End If


            ' Column 19 takes the remaining width. Columns 10, 11 and 14 (Discount, VAT and TVAT
            ' in Ref) are always hidden but still hold values.
            .Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            .Columns(10).Visible = False
            .Columns(11).Visible = False
            .Columns(14).Visible = False
        End With
    End Sub

    ''' <summary>
    ''' Refills the field, caption and width lists from Read_Records. DG_Size and Ref read
    ''' Width_List and Caption2_List by position, so this must run before them, as Auto_Size
    ''' arranges.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()

        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Call Read_Records("", Field_List, Caption1_List, Caption2_List, Width_List, 105)

    End Sub

    ''' <summary>
    ''' Index 1 reloads DG from Stock_G; any other value reloads DG2 from ACC_E. loopC starts at -1
    ''' and is raised before each use, so it is the zero-based index of both the new grid row and
    ''' the DataTable row.
    ''' </summary>
    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        Dim loopC As Integer = -1

        '1 - Buy | Sale
        If Index = 1 Then
            Dim StockDG As DataGridView = DG

            ' Headers for columns 0 to 17 come from Caption2_List at the same position. With flag
            ' 11 off, columns 5 to 9 are relabelled with the same swap used by DG_Size and by the
            ' loading loop below.
            For K = 0 To 17
                StockDG.Columns(K).HeaderText = Caption2_List.Items(K)
            Next
            If Users_Check(11) = False Then
                StockDG.Columns(5).HeaderText = Caption2_List.Items(6)
                StockDG.Columns(6).HeaderText = Caption2_List.Items(7)
                StockDG.Columns(7).HeaderText = Caption2_List.Items(5)
                StockDG.Columns(8).HeaderText = Caption2_List.Items(9)
                StockDG.Columns(9).HeaderText = Caption2_List.Items(8)
            End If

            ' RowCount is read once when the loop starts, and row 0 is removed on each pass, which
            ' empties the grid from the top.
            For I = 0 To StockDG.RowCount - 1
                StockDG.Rows.RemoveAt(0)
            Next

            Call DG_Size()

            ' Only lines of document NumRec whose TypeE is an empty string are read, in Num order.
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            For I = 1 To DS.Tables("Stock_G").Rows.Count


                With StockDG
                    ' One row is added per record so the grid index matches loopC. The header cell
                    ' shows a 1-based line number.
                    .RowCount = .RowCount + 1
                End With

                loopC += 1
                StockDG.Rows.Item(loopC).HeaderCell.Value = (loopC + 1).ToString
                StockDG(0, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Stock").ToString
                StockDG(1, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("SGroup").ToString
                StockDG(2, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Code").ToString
                StockDG(3, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Name").ToString
                StockDG(4, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("BarCode").ToString
                ' Both branches store the same five fields, each in one of the two column orders
                ' that DG_Size expects.
                If Users_Check(11) = True Then
                    StockDG(5, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Serial").ToString
                    StockDG(6, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Mensure").ToString
                    StockDG(7, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Color").ToString
                    StockDG(8, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Qty").ToString
                    StockDG(9, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Type").ToString
                Else
                    StockDG(5, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Mensure").ToString
                    StockDG(6, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Color").ToString
                    StockDG(7, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Serial").ToString
                    StockDG(8, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Type").ToString
                    StockDG(9, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Qty").ToString
                End If

                StockDG(10, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Discount").ToString
                StockDG(11, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("VAT").ToString
                StockDG(12, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("UPrice").ToString
                StockDG(13, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Total").ToString
                StockDG(14, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("TVAT").ToString
                StockDG(15, loopC).Value = DS.Tables("Stock_G").Rows(loopC)("Note").ToString
                ' Dates are shown as dd/MM/yyyy. If the text does not convert, CDate throws and
                ' the statement is skipped, which leaves the cell as it was.
                StockDG(16, loopC).Value = Format(CDate(DS.Tables("Stock_G").Rows(loopC)("Date1").ToString), "dd/MM/yyyy")
                StockDG(17, loopC).Value = Format(CDate(DS.Tables("Stock_G").Rows(loopC)("Date2").ToString), "dd/MM/yyyy")
                ' The balance uses Mensure, Color and Type from their columns in the flag-11
                ' order. In the other order, Type is passed as an empty string.
                If Users_Check(11) = True Then
                    If Users_CheckL(16) = True Then
                        StockDG(18, loopC).Value = Read_Balance(StockDG(2, loopC).Value, StockDG(0, loopC).Value, StockDG(6, loopC).Value, StockDG(7, loopC).Value, StockDG(9, loopC).Value, Pay.Text)
                    End If
                Else
                    If Users_CheckL(16) = True Then
                        StockDG(18, loopC).Value = Read_Balance(StockDG(2, loopC).Value, StockDG(0, loopC).Value, StockDG(5, loopC).Value, StockDG(6, loopC).Value, "", Pay.Text)
                    End If
                End If
                ' Column 19 is looked up from Code and the Type column, which is column 9 or
                ' column 8 depending on flag 11.
                StockDG(19, loopC).Value = Read_NameE(StockDG(2, loopC).Value, StockDG(If(Users_Check(11) = True, 9, 8), loopC).Value)
                StockDG(20, loopC).Value = tKg

            Next I

            With StockDG
                ' Fifty blank rows are appended after the loaded lines for new entries.
                .RowCount = .RowCount + 50
            End With

            ' The table is emptied once its rows are copied into the grid.
            DS.Tables("Stock_G").Clear()

            StockDG = Nothing

        Else

            Dim AccDG As DataGridView = DG2

            For I = 0 To AccDG.RowCount - 1
                AccDG.Rows.RemoveAt(0)
            Next

            ' Account lines for NumQ are read into DG2 in Num order. Unlike DG, no header
            ' numbering is set here.
            Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
            For I = 1 To DS.Tables("ACC_E").Rows.Count


                With AccDG
                    .RowCount = .RowCount + 1
                End With

                loopC += 1

                AccDG(0, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("Maden").ToString
                AccDG(1, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("Daen").ToString
                AccDG(2, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("Code").ToString
                AccDG(3, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("Name").ToString
                AccDG(4, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("Note").ToString
                AccDG(5, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("SNumDoc").ToString

                ' Money is compared as text with SMoney.Text. When they are equal, columns 6 and 7
                ' are left blank; otherwise Money and SolM are shown.
                If Not DS.Tables("ACC_E").Rows(loopC)("Money").ToString = SMoney.Text Then
                    AccDG(6, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("Money").ToString
                    AccDG(7, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("SolM").ToString
                Else
                    AccDG(6, loopC).Value = ""
                    AccDG(7, loopC).Value = ""
                End If

                AccDG(8, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("RMoney").ToString
                AccDG(9, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("NumDoc").ToString
                AccDG(10, loopC).Value = DS.Tables("ACC_E").Rows(loopC)("NumInv").ToString

            Next I

            With AccDG
                .RowCount = .RowCount + 50
            End With

            DS.Tables("ACC_E").Clear()

            AccDG = Nothing
        End If

    End Sub

End Class
