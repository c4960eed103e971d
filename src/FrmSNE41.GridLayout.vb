' Lays out and fills the item grid. Auto_Size loads the field, width and caption lists through
' Get_Fields, sizes the form to the main window, and shifts or stretches controls by the size
' change. Ref clears the grid, sets headers, lets DG_Size apply widths and hide columns, then
' loads the Stock_G lines for NumRec. Users_Check(11) sets the order of columns 5–9 in the same
' way for widths, headers and data, and the grid event handlers map columns to pickers by that
' order.
Partial Public Class FrmSNE41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Get_Fields runs first so that Width_List and Caption2_List are filled before DG_Size or Ref
    ''' read them.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        '=========================
        Call Get_Fields()
        '=========================
        Top = 20
        Left = 20

        Dim iH As Integer
        Dim iW As Integer

        ' The old size is saved and the form is resized to the main window less a 40-pixel margin,
        ' leaving iW and iH as the growth. Example: a 900-wide form under a 1300-wide toolstrip
        ' becomes 1260 wide, giving iW = 360.
        iW = Width
        iH = Height
        Width = FrmMain.ToolStrip1.Width - 40
        Height = FrmMain.Height - 40
        iH = Height - iH
        iW = Width - iW


        'resize group1
        GroupBox2.Width = GroupBox2.Width + iW
        '-------------------------------------
        'resize group2
        GroupBox3.Width = GroupBox3.Width + iW
        ' GroupBox3 moves down by iH so it stays the same distance above the bottom edge.
        GroupBox3.Top = GroupBox3.Top + iH
        '-------------------------------------
        SP.Left = (SP.Left) + iW
        Audit.Left = (Audit.Left) + iW
        '-------------------------------------
        Label6.Left = (Label6.Left) + iW
        SDate.Left = (SDate.Left) + iW
        '-------------------------------------

        DG.Width = DG.Width + iW
        ' The grid takes all of the growth in both directions.
        DG.Height = DG.Height + iH

        ' Buttons and totals below the grid move down by iH, and those on the right move across by
        ' iW, keeping their place against the bottom and right edges.
        CmdRef.Top = CmdRef.Top + iH
        CmdFields.Top = CmdFields.Top + iH
        CmdXls.Top = CmdXls.Top + iH
        CmdXls1.Top = CmdXls1.Top + iH
        CmdQty.Top = CmdQty.Top + iH
        CmdFind.Top = CmdFind.Top + iH
        CmdDel.Top = CmdDel.Top + iH
        CmdPast.Top = CmdPast.Top + iH
        CmdCut.Top = CmdCut.Top + iH
        CmdCopy.Top = CmdCopy.Top + iH
        CmdInsert.Top = CmdInsert.Top + iH

        CmdRef.Left = CmdRef.Left + iW
        CmdXls.Left = CmdXls.Left + iW
        CmdXls1.Left = CmdXls1.Left + iW
        CmdQty.Left = CmdQty.Left + iW
        CmdFind.Left = CmdFind.Left + iW
        CmdDel.Left = CmdDel.Left + iW
        CmdPast.Left = CmdPast.Left + iW
        CmdCut.Left = CmdCut.Left + iW
        CmdCopy.Left = CmdCopy.Left + iW
        CmdInsert.Left = CmdInsert.Left + iW
        CmdFields.Left = CmdFields.Left + iW

        SumNum.Top = SumNum.Top + iH
        SumLines.Top = SumLines.Top + iH
        SumKg.Top = SumKg.Top + iH

        Note.Width = Note.Width + iW

        CmdPrint.Top = CmdPrint.Top + iH
        CmdNew.Top = CmdNew.Top + iH
        CmdSave.Top = CmdSave.Top + iH
        CmdExit.Top = CmdExit.Top + iH
        CmdPrint.Left = CmdPrint.Left + iW
        CmdSave.Left = CmdSave.Left + iW
        CmdNew.Left = CmdNew.Left + iW

    End Sub

    ''' <summary>
    ''' CCel_Size applies Width_List first. The steps after it only hide columns or, when
    ''' Users_Check(11) is off, reassign the widths of columns 5–9.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        '==================================
        With DG
            Call CCel_Size(DG, Width_List)
            '=================================
            '==================================
            'Number
            '==================================
            If Users_Check(11) Then
                ' Columns are only hidden here, never made visible. Flags 25 and 26 follow the
                ' Mensure and Color data, which sit in columns 6/7 or 5/6 depending on the layout.
                If Not Users_Check(7) Then .Columns(5).Visible = False
                '----------------------------------
                If Not Users_Check(25) Then .Columns(6).Visible = False
                If Not Users_Check(26) Then .Columns(7).Visible = False
            Else
                ' With Users_Check(11) off, column 5 holds Mensure and takes width entry 6, and
                ' column 7 holds Serial and takes entry 5. Columns 8 and 9 swap entries 9 and 8,
                ' the same permutation Ref applies to headers and data.
                .Columns(5).Width = Width_List.Items(6)
                .Columns(6).Width = Width_List.Items(7)
                .Columns(7).Width = Width_List.Items(5)
                .Columns(8).Width = Width_List.Items(9)
                .Columns(9).Width = Width_List.Items(8)
                '----------------------------
                If Not Users_Check(25) Then .Columns(5).Visible = False
                If Not Users_Check(26) Then .Columns(6).Visible = False
            End If

            If Not Users_Check(8) Then .Columns(4).Visible = False

            If Not Users_Check(16) Then .Columns(11).Visible = False

            If Not Users_Check(6) Then
                .Columns(12).Visible = False
                .Columns(13).Visible = False
            End If
        End With
    End Sub
    Private Sub Get_Fields()
        On Error Resume Next
        '================================
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        '================================
        Dim Exp1 As String

        Exp1 = ""
        Call Read_Records(Exp1, Field_List, Caption1_List, Caption2_List, Width_List, 121)
    End Sub
    Private Sub Ref()
        On Error Resume Next
        '------------------------------------------
        Dim nR As Integer = -1
        Dim ii As Integer
        Dim i As Integer
        '------------------------------------------
        With DG
            '================================
            '================================
            For ii = 0 To 13
                ' Headers for columns 0–13 come from Caption2_List by index. Columns 5–9 are then
                ' relabelled when Users_Check(11) is off.
                .Columns(ii).HeaderText = Caption2_List.Items(ii)
            Next ii
            '================================
            If Not Users_Check(11) Then
                .Columns(5).HeaderText = Caption2_List.Items(6)
                .Columns(6).HeaderText = Caption2_List.Items(7)
                .Columns(7).HeaderText = Caption2_List.Items(5)
                .Columns(8).HeaderText = Caption2_List.Items(9)
                .Columns(9).HeaderText = Caption2_List.Items(8)
            End If
            '================================
            For i = 0 To .RowCount - 1
                ' The loop bound is fixed when the loop starts, so removing row 0 that many times
                ' empties the grid even as RowCount shrinks.
                .Rows.RemoveAt(0)
            Next i
            '================================
            Call DG_Size()
            '================================
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " + CStr(NumRec) + " Order By [Num]", "Stock_G", DS)
            '================================
            For i = 0 To DS.Tables("Stock_G").Rows.Count - 1
                ' Each record adds one grid row. nR tracks that row, and its header shows the
                ' 1-based number.
                .RowCount += 1
                nR = nR + 1
                .Rows(nR).HeaderCell.Value = CStr(nR + 1)
                .Item(0, nR).Value = DS.Tables("Stock_G").Rows(i)("Stock").ToString
                .Item(1, nR).Value = DS.Tables("Stock_G").Rows(i)("SGroup").ToString
                .Item(2, nR).Value = DS.Tables("Stock_G").Rows(i)("Code").ToString
                .Item(3, nR).Value = DS.Tables("Stock_G").Rows(i)("Name").ToString
                .Item(4, nR).Value = DS.Tables("Stock_G").Rows(i)("BarCode").ToString
                If Users_Check(11) Then
                    .Item(5, nR).Value = DS.Tables("Stock_G").Rows(i)("Serial").ToString
                    .Item(6, nR).Value = DS.Tables("Stock_G").Rows(i)("Mensure").ToString
                    .Item(7, nR).Value = DS.Tables("Stock_G").Rows(i)("Color").ToString
                    .Item(8, nR).Value = DS.Tables("Stock_G").Rows(i)("Qty").ToString
                    .Item(9, nR).Value = DS.Tables("Stock_G").Rows(i)("Type").ToString
                Else
                    .Item(5, nR).Value = DS.Tables("Stock_G").Rows(i)("Mensure").ToString
                    .Item(6, nR).Value = DS.Tables("Stock_G").Rows(i)("Color").ToString
                    .Item(7, nR).Value = DS.Tables("Stock_G").Rows(i)("Serial").ToString
                    .Item(8, nR).Value = DS.Tables("Stock_G").Rows(i)("Type").ToString
                    .Item(9, nR).Value = DS.Tables("Stock_G").Rows(i)("Qty").ToString
                End If
                .Item(10, nR).Value = DS.Tables("Stock_G").Rows(i + 1)("Stock").ToString
                .Item(11, nR).Value = DS.Tables("Stock_G").Rows(i)("Note").ToString
                ' Date1 and Date2 are parsed with CDate and displayed as dd/MM/yyyy.
                .Item(12, nR).Value = Format(CDate(DS.Tables("Stock_G").Rows(i)("Date1").ToString), "dd/MM/yyyy")
                .Item(13, nR).Value = Format(CDate(DS.Tables("Stock_G").Rows(i)("Date2").ToString), "dd/MM/yyyy")

                .Item(14, nR).Value = DS.Tables("Stock_G").Rows(i)("UPrice").ToString
                .Item(15, nR).Value = DS.Tables("Stock_G").Rows(i)("Total").ToString

                ' Read_NameE receives the code and column 9 (Type when Users_Check(11) is on, Qty
                ' otherwise) and leaves a value in tKg, which goes into column 16.
                Call Read_NameE(.Item(2, nR).Value, .Item(9, nR).Value)
                .Item(16, nR).Value = tKg

                i = i + 1
            Next i
            '=================================
            .RowCount += 50
            '=================================
            DS.Tables("Stock_G").Clear()
            '=================================
        End With
    End Sub

End Class
