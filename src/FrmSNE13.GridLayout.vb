' Stretches the form's controls to fill the main window and then fills the item grid DG or the
' accounting grid DG2 from a saved document. Auto_Size calls Get_Fields first, and that fills the
' list controls Width_List and Caption2_List. DG_Size and Ref read those lists by index, so the
' lists must be loaded before either method runs. Ref(1) empties DG, reapplies DG_Size and loads
' Stock_G rows for NumRec, while any other index loads ACC_E rows for NumQ into DG2.
' Users_Check(11) chooses between two orders for columns 5 to 9, and both DG_Size and Ref follow
' it.
Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    '=================================================
    Private Sub Auto_Size()
        ' Any failing statement is skipped and the rest still run, so a control that cannot be
        ' moved does not stop the layout pass.
        On Error Resume Next
        Dim PWidth As Integer
        ' Loads field names, captions and widths before anything reads them.
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        ' The size before resizing is kept so that the growth in each direction can be worked out
        ' below.
        PWidth = Me.Width
        Dim PHeight = Me.Height
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        ' PHeight and PWidth now hold the growth. For example, a form designed 800 wide with
        ' ToolStrip1 1240 wide becomes 1200 wide, which gives PWidth = 400.
        PHeight = Me.Height - PHeight
        PWidth = Me.Width - PWidth

        '==========================================
        GroupBox2.Width = GroupBox2.Width + PWidth
        '--------------------------------------------------
        GroupBox3.Width = GroupBox3.Width + PWidth
        '-------------------------
        GroupBox4.Width = GroupBox4.Width + PWidth
        '-------------------------
        GroupBox3.Top = GroupBox3.Top + PHeight
        '=========================================
        SName.Width = SName.Width + PWidth / 2
        '-----------------------------------------
        Label9.Left = Label9.Left + PWidth / 2
        ' Controls in the middle band move by half the growth. PWidth / 2 is a Double, so each sum
        ' is rounded back to Integer on assignment: with PWidth = 401, a Left of 100 becomes 300.5
        ' and rounds to 300.
        CCode.Left = CCode.Left + PWidth / 2
        Customer.Left = Customer.Left + PWidth / 2
        Customer.Width = Customer.Width + PWidth / 2
        '-----------------------------------------
        Label40.Left = Label40.Left + PWidth / 2
        SMoney.Left = SMoney.Left + PWidth / 2
        '----------------------------------------
        Label39.Left = Label39.Left + PWidth / 2
        RMoney.Left = RMoney.Left + PWidth / 2
        '------------------------------------------
        SolM.Left = SolM.Left + PWidth / 2
        '---------------------------------------------
        Label1.Left = Label1.Left + PWidth / 2
        TSale.Left = TSale.Left + PWidth / 2
        '============================================
        Label10.Left = Label10.Left + PWidth
        ' Controls at the right edge move by the full growth, which keeps their distance from the
        ' right border.
        Discount.Left = Discount.Left + PWidth
        '--------------------------------------------
        Label13.Left = Label13.Left + PWidth
        '--------------------------------------------
        Label12.Left = Label12.Left + PWidth
        PayTime.Left = PayTime.Left + PWidth
        '---------------------------------------------
        Label14.Left = Label14.Left + PWidth
        SP.Left = SP.Left + PWidth
        '=========================================
        Audit.Left = Audit.Left + PWidth
        '=========================================
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + PWidth
        '=========================================
        DG.Width = DG.Width + PWidth
        ' The grid takes all the extra width and height, so everything below it moves down by
        ' PHeight.
        DG.Height = DG.Height + PHeight
        '---------------------------------------------------
        CmdRef.Top = CmdRef.Top + PHeight
        CmdFields.Top = CmdFields.Top + PHeight
        CmdXls.Top = CmdXls.Top + PHeight
        CmdXls1.Top = CmdXls1.Top + PHeight
        CmdQty.Top = CmdQty.Top + PHeight
        CmdFind.Top = CmdFind.Top + PHeight
        CmdCMoney.Top = CmdCMoney.Top + PHeight
        CmdDel.Top = CmdDel.Top + PHeight
        CmdPast.Top = CmdPast.Top + PHeight
        CmdCut.Top = CmdCut.Top + PHeight
        CmdCopy.Top = CmdCopy.Top + PHeight
        CmdInsert.Top = CmdInsert.Top + PHeight
        CmdCDiscount.Top = CmdCDiscount.Top + PHeight
        '------------------------------------------------------
        CmdRef.Left = CmdRef.Left + PWidth
        ' The side buttons move right as well as down, so they stay at the grid's lower right
        ' corner.
        CmdFields.Left = CmdFields.Left + PWidth
        CmdXls.Left = CmdXls.Left + PWidth
        CmdXls1.Left = CmdXls1.Left + PWidth
        CmdQty.Left = CmdQty.Left + PWidth
        CmdFind.Left = CmdFind.Left + PWidth
        CmdCMoney.Left = CmdCMoney.Left + PWidth
        CmdDel.Left = CmdDel.Left + PWidth
        CmdPast.Left = CmdPast.Left + PWidth
        CmdCut.Left = CmdCut.Left + PWidth
        CmdCopy.Left = CmdCopy.Left + PWidth
        CmdInsert.Left = CmdInsert.Left + PWidth
        CmdCDiscount.Left = CmdCDiscount.Left + PWidth
        '----------------------------------------------------
        '---------------------------------------
        Total.Top = Total.Top + PHeight
        ' The totals move down only and keep their horizontal place.
        SumNum.Top = SumNum.Top + PHeight
        SumLines.Top = SumLines.Top + PHeight
        SumKg.Top = SumKg.Top + PHeight
        '--------------------------------------------
        Label15.Left = Label15.Left + PWidth
        Balance.Left = Balance.Left + PWidth
        '============================================     
        Note.Width = Note.Width + PWidth
        '-----------------------------------------------
        CmdPrint.Top = CmdPrint.Top + PHeight
        ' All six bottom buttons move down, but only Print, Save, Inv and New move right as well.
        CmdNew.Top = CmdNew.Top + PHeight
        CmdSave.Top = CmdSave.Top + PHeight
        CmdInv.Top = CmdInv.Top + PHeight
        CmdBillPrint.Top = CmdBillPrint.Top + PHeight
        CmdExit.Top = CmdExit.Top + PHeight
        '---------------------------------------------------
        CmdPrint.Left = CmdPrint.Left + PWidth
        CmdSave.Left = CmdSave.Left + PWidth
        CmdInv.Left = CmdInv.Left + PWidth
        CmdNew.Left = CmdNew.Left + PWidth


    End Sub

    ''' <summary>
    ''' Sets column widths from Width_List and then hides columns according to the user's permission
    ''' flags.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        Dim V As DataGridView
        V = DG
        CCel_Size(DG, Width_List)
        If Users_Check(11) Then
            If Not Users_Check(7) Then V.Columns(5).Visible = False
            If Not Users_Check(25) Then V.Columns(6).Visible = False
            If Not Users_Check(26) Then V.Columns(7).Visible = False
        Else
            ' Without flag 11 the grid shows Mensure, Color, Serial, Type and Qty in columns 5 to
            ' 9, so each column takes the width stored for that field's slot in the other order.
            ' For example, column 5 shows Mensure, which sits in column 6 in the flag-11 order, so
            ' it uses Width_List.Items(6).
            V.Columns(5).Width = Width_List.Items(6)
            V.Columns(6).Width = Width_List.Items(7)
            V.Columns(7).Width = Width_List.Items(5)
            V.Columns(8).Width = Width_List.Items(9)
            V.Columns(9).Width = Width_List.Items(8)
            ' The same flags follow the same fields in both orders: 25 controls Mensure and 26
            ' controls Color. In this order the Serial column has no visibility check.
            If Not Users_Check(25) Then V.Columns(5).Visible = False
            If Not Users_Check(26) Then V.Columns(6).Visible = False
        End If
        ' Column 4 holds BarCode, 15 Note, 16 and 17 the two dates, 18 the balance and 19 NameE.
        ' Column 18 is gated by the same Users_CheckL(16) flag that lets Ref fill it.
        If Not Users_Check(8) Then V.Columns(4).Visible = False
        If Not Users_Check(16) Then V.Columns(15).Visible = False
        If Not Users_Check(6) Then V.Columns(16).Visible = False
        If Not Users_Check(6) Then V.Columns(17).Visible = False
        If Not Users_CheckL(16) Then V.Columns(18).Visible = False
        If Not Users_Check(27) Then V.Columns(19).Visible = False
        V.Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        ' Discount, VAT and TVAT (columns 10, 11 and 14) are always hidden but are still filled by
        ' Ref.
        V.Columns(10).Visible = False
        V.Columns(11).Visible = False
        V.Columns(14).Visible = False
        V = Nothing
    End Sub
    ''' <summary>
    ''' Clears the four lists and refills them through Read_Records with selector 105 and an empty
    ''' Order. Clearing first keeps repeated calls from adding entries twice.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim Order As String = ""
        Read_Records(Order, Field_List, Caption1_List, Caption2_List, Width_List, 105)
    End Sub
    ''' <summary>
    ''' Index 1 reloads the item grid DG from Stock_G, and any other value reloads DG2 from ACC_E.
    ''' </summary>
    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        Dim NR As Integer = -1
        Dim I, N, N1, N2, N4 As Integer
        Dim D As DataGridView
        If Index = 1 Then 'ALL
            D = DG
            ' Only headers 0 to 17 come from Caption2_List, so columns 18 to 20 keep their
            ' existing headers.
            For I = 0 To 17
                D.Columns(I).HeaderText = Caption2_List.Items(I)
            Next I
            ' This swaps the headers for columns 5 to 9 to match the order that DG_Size and the
            ' row fill use without flag 11.
            If Not Users_Check(11) Then
                D.Columns(5).HeaderText = Caption2_List.Items(6)
                D.Columns(6).HeaderText = Caption2_List.Items(7)
                D.Columns(7).HeaderText = Caption2_List.Items(5)
                D.Columns(8).HeaderText = Caption2_List.Items(9)
                D.Columns(9).HeaderText = Caption2_List.Items(8)
            End If
            ' The bound is read once, so removing row 0 that many times empties the grid.
            For N = 0 To D.RowCount - 1
                D.Rows.RemoveAt(0)
            Next N
            Call DG_Size()
            ' Only lines whose TypeE is empty are loaded, in Num order.
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            ' NR is a zero-based index into both the grid rows and the table rows, so they stay in
            ' step. For the third record N1 = 3, NR = 2, and the row header shows "3".
            For N1 = 1 To DS.Tables("Stock_G").Rows.Count
                D.RowCount = D.RowCount + 1
                NR = NR + 1
                D.Rows(NR).HeaderCell.Value = (NR + 1).ToString
                D.Item(0, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Stock").ToString
                D.Item(1, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("SGroup").ToString
                D.Item(2, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Code").ToString
                D.Item(3, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Name").ToString
                D.Item(4, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("BarCode").ToString
                If Users_Check(11) Then
                    D.Item(5, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Serial").ToString
                    D.Item(6, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Mensure").ToString
                    D.Item(7, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Color").ToString
                    D.Item(8, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Qty").ToString
                    D.Item(9, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Type").ToString
                Else
                    D.Item(5, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Mensure").ToString
                    D.Item(6, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Color").ToString
                    D.Item(7, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Serial").ToString
                    D.Item(8, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Type").ToString
                    D.Item(9, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Qty").ToString
                End If
                D.Item(10, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Discount").ToString
                D.Item(11, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("VAT").ToString
                D.Item(12, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("UPrice").ToString
                D.Item(13, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Total").ToString
                D.Item(14, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("TVAT").ToString
                D.Item(15, NR).Value() = DS.Tables("Stock_G").Rows(NR).Item("Note").ToString
                ' Dates are reformatted as dd/MM/yyyy text. If a value cannot be converted, CDate
                ' raises an error, the statement is skipped and the cell stays empty.
                D.Item(16, NR).Value() = Format(CDate(DS.Tables("Stock_G").Rows(NR).Item("Date1").ToString), "dd/MM/yyyy")
                D.Item(17, NR).Value() = Format(CDate(DS.Tables("Stock_G").Rows(NR).Item("Date2").ToString), "dd/MM/yyyy")
                If Users_Check(11) Then
                    ' Read_Balance receives code, stock, Mensure, Color and Type from whichever
                    ' columns hold them in the active order. The other order passes an empty Type.
                    If Users_CheckL(16) Then D.Item(18, NR).Value() = Read_Balance(D.Item(2, NR).Value, D.Item(0, NR).Value, D.Item(6, NR).Value, D.Item(7, NR).Value, D.Item(9, NR).Value, Pay.Text)
                Else
                    If Users_CheckL(16) Then D.Item(18, NR).Value() = Read_Balance(D.Item(2, NR).Value, D.Item(0, NR).Value, D.Item(5, NR).Value, D.Item(6, NR).Value, "", Pay.Text)
                End If
                D.Item(19, NR).Value() = Read_NameE(D.Item(2, NR).Value, D.Item(9, NR).Value)
                D.Item(20, NR).Value() = tKg
            Next
            ' Fifty blank rows are appended for new entry below the loaded lines.
            D.RowCount = D.RowCount + 50
            ' Empties the Stock_G table in DS once its rows have been copied into the grid.
            DS.Tables("Stock_G").Clear()
            D = Nothing
        Else 'ACC
            D = DG2
            ' This empties DG2 the same way DG is emptied above.
            For N2 = 0 To D.RowCount - 1
                D.Rows.RemoveAt(0)
            Next N2
            Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
            For N4 = 1 To DS.Tables("ACC_E").Rows.Count
                D.RowCount = D.RowCount + 1
                NR = NR + 1
                D.Item(0, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("Maden").ToString
                D.Item(1, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("Daen").ToString
                D.Item(2, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("Code").ToString
                D.Item(3, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("Name").ToString
                D.Item(4, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("Note").ToString
                D.Item(5, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("SNumDoc").ToString
                ' Money and SolM are shown only when the line's Money differs from the form's
                ' SMoney text. For example, both equal to "USD" leaves columns 6 and 7 blank.
                If DS.Tables("ACC_E").Rows(NR).Item("Money").ToString <> SMoney.Text Then
                    D.Item(6, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("Money").ToString
                    D.Item(7, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("SolM").ToString
                Else
                    D.Item(6, NR).Value() = ""
                    D.Item(7, NR).Value() = ""
                End If
                D.Item(8, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("RMoney").ToString
                D.Item(9, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("NumDoc").ToString
                D.Item(10, NR).Value() = DS.Tables("ACC_E").Rows(NR).Item("NumInv").ToString
            Next
            D.RowCount = D.RowCount + 50
            DS.Tables("ACC_E").Clear()
            D = Nothing
        End If
    End Sub
End Class
