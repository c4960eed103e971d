' Lays out the sales form and loads its grids. It drives an optional serial customer display and a
' second screen, stretches the designed controls to fit the primary monitor, and fills either DG1
' with the lines of record NumRec or DG2 with the entries of NumQ. Get_Fields refills the caption
' and width lists, which DG_Size and Ref then read by column number. Ref clears a grid, copies
' each row of a table in the shared DS into it, adds spare rows and empties that table.
' Users_Check(11) switches DG1 between two orders of columns 5 to 9, and every method here follows
' that switch.
Partial Class FrmSNE21
    Inherits System.Windows.Forms.Form

    Private Sub Open_Pole()

        ' Each method in this file runs under On Error Resume Next, so a failing step, such as
        ' opening a busy port, is skipped and the following steps still run.
        On Error Resume Next

        ' The serial display is driven only when the pole option is 1 and a port name is set.
        If Users_ACC_T_Pole = 1 And Users_ACC_T_ComPort <> "" Then
            Dim tmp As String = ""

            With Pole

                .PortName = Users_ACC_T_ComPort
                .BaudRate = 9600
                .Parity = IO.Ports.Parity.None
                .DataBits = 8
                .StopBits = IO.Ports.StopBits.One

                ' Open is skipped when the port is already open, so calling this again only
                ' rewrites the text.
                If Not .IsOpen Then .Open()

            End With

            ' Centres the text in MaxChar columns. With MaxChar 20 and a 7-character text, Int(13
            ' / 2) is 6, so PadLeft(14) adds 7 spaces and the loop below adds the last 6. A text
            ' longer than MaxChar is written in full and unchanged.
            tmp = Users_ACC_T_WelcomeText.PadLeft(Users_ACC_T_MaxChar _
                                                  - Int((Users_ACC_T_MaxChar - Users_ACC_T_WelcomeText.Length) / 2), " "c)

            For K As Integer = 1 To Users_ACC_T_MaxChar - Len(tmp)
                tmp = tmp & " "
            Next

            Pole.Write(tmp)

            Pole.Write("".PadLeft(Users_ACC_T_MaxChar, " "c))

        End If

        ' The second screen is fed whenever the pole option is on and more than one screen is
        ' present, whether or not a port was opened.
        If Users_ACC_T_Pole = 1 And Screen.AllScreens.Length > 1 Then

            With Second_Screen

                .Set_Size(1)

                .Set_Item(Users_ACC_T_WelcomeText, Users_Title1, DG1, SolNet.Text)

            End With

        End If

    End Sub

    ''' <summary>
    ''' Errors from closing or disposing a port that was never opened are ignored.
    ''' </summary>
    Private Sub Close_Pole()

        On Error Resume Next

        With Pole

            .Close()
            .Dispose()

        End With

    End Sub

    ''' <summary>
    ''' W and H first hold the designed size and then become the growth. A 1024 by 700 form on a
    ''' 1366 by 768 screen without TopMost gets H = 728 - 700 = 28 and W = 342.
    ''' </summary>
    Private Sub Auto_Size()

        On Error Resume Next
        Dim W As Integer
        Dim H As Integer

        ' Refills the lists that DG_Size and Ref read by index.
        Get_Fields()

        Me.Top = 0
        Me.Left = 0
        W = Me.Width
        H = Me.Height

        Me.TopMost = Users_EmpChk(96)

        Me.Size = SystemInformation.PrimaryMonitorSize

        ' When the form is not TopMost, 40 pixels of height are left free at the bottom of the
        ' screen.
        If Users_EmpChk(96) = False Then
            Me.Height = Me.Height - 40
        End If
        H = Me.Height - H
        W = Me.Width - W

        ' Controls at the right edge move by W, those at the bottom move by H, and wide fields
        ' grow by W.
        GroupBox1.Width = GroupBox1.Width + W
        GroupBox2.Width = GroupBox2.Width + W
        GroupBox5.Width = GroupBox5.Width + W
        GroupBox5.Top = GroupBox5.Top + H
        GroupBox8.Width = GroupBox8.Width + W
        GroupBox8.Top = GroupBox8.Top + H
        Label40.Left = Label40.Left + W
        SMoney.Left = SMoney.Left + W
        Label39.Left = Label39.Left + W
        RMoney.Left = RMoney.Left + W
        SolM.Left = SolM.Left + W
        Label9.Left = Label9.Left + W
        TSale.Left = TSale.Left + W
        Label10.Left = Label10.Left + W
        TPay.Left = TPay.Left + W
        Audit.Left = Audit.Left + W
        CheckBox1.Left = CheckBox1.Left + W
        SName.Width = SName.Width + W
        Customer.Width = Customer.Width + W

        ' The six stacked B buttons share the extra height: each grows by H / 6 and moves down by
        ' its position times H / 6. With H = 60, each grows by 10 and BTotal moves down by 50. The
        ' Double results are rounded when assigned.
        GroupBox4.Height = GroupBox4.Height + H
        BStock.Height = BStock.Height + (H / 6)
        BGroup.Height = BGroup.Height + (H / 6)
        BName.Height = BName.Height + (H / 6)
        BQty.Height = BQty.Height + (H / 6)
        BUPrice.Height = BUPrice.Height + (H / 6)
        BTotal.Height = BTotal.Height + (H / 6)
        BGroup.Top = BGroup.Top + (H / 6)
        BName.Top = BName.Top + (H / 6) * 2
        BQty.Top = BQty.Top + (H / 6) * 3
        BUPrice.Top = BUPrice.Top + (H / 6) * 4
        BTotal.Top = BTotal.Top + (H / 6) * 5

        'List
        DG1.Width = DG1.Width + W
        DG1.Height = DG1.Height + H
        CmdRef.Top = CmdRef.Top + H
        CmdFields.Top = CmdFields.Top + H
        CmdFind.Top = CmdFind.Top + H
        CmdDel.Top = CmdDel.Top + H
        CmdPast.Top = CmdPast.Top + H
        CmdCut.Top = CmdCut.Top + H
        CmdCopy.Top = CmdCopy.Top + H
        CmdInsert.Top = CmdInsert.Top + H
        CmdRef.Left = CmdRef.Left + W
        CmdFields.Left = CmdFields.Left + W
        CmdFind.Left = CmdFind.Left + W
        CmdDel.Left = CmdDel.Left + W
        CmdPast.Left = CmdPast.Left + W
        CmdCut.Left = CmdCut.Left + W
        CmdCopy.Left = CmdCopy.Left + W
        CmdInsert.Left = CmdInsert.Left + W

        Total.Top = Total.Top + H
        SumNum.Top = SumNum.Top + H
        SumLines.Top = SumLines.Top + H
        SumKg.Top = SumKg.Top + H

        Note.Width = Note.Width + W
        CmdNew.Left = CmdNew.Left + W
        CmdCash.Left = CmdCash.Left + W
        CmdPrint.Left = CmdPrint.Left + W
        CmdCredit.Left = CmdCredit.Left + W
        CmdAccount.Left = CmdAccount.Left + W
        CmdBillPrint.Left = CmdBillPrint.Left + W
        CmdDraftSave.Left = CmdDraftSave.Left + W


    End Sub

    ''' <summary>
    ''' Flag 25 hides the Mensure column and flag 26 hides the Color column in both layouts, though
    ''' those columns sit at different indexes in each. This method only hides columns and never
    ''' shows them again.
    ''' </summary>
    Private Sub DG_Size()

        On Error Resume Next

        With DG1
            CCel_Size(DG1, Width_List)

            If Users_Check(11) = True Then

                If Users_Check(7) = False Then .Columns(5).Visible = False
                If Users_Check(25) = False Then .Columns(6).Visible = False
                If Users_Check(26) = False Then .Columns(7).Visible = False
            Else

                ' In the alternate layout the widths follow the fields. Mensure at column 5 takes
                ' entry 6, Serial at column 7 takes entry 5, and entries 8 and 9 are swapped for
                ' the last two columns.
                .Columns(5).Width = Width_List.Items.Item(6)
                .Columns(6).Width = Width_List.Items.Item(7)
                .Columns(7).Width = Width_List.Items.Item(5)
                .Columns(8).Width = Width_List.Items.Item(9)
                .Columns(9).Width = Width_List.Items.Item(8)

                If Users_Check(25) = False Then .Columns(5).Visible = False
                If Users_Check(26) = False Then .Columns(6).Visible = False
            End If

            'Discount
            If Users_Check(20) = False Then .Columns(10).Visible = False
            'VAT
            If Users_Check(17) = False Then .Columns(11).Visible = False

            'VAT
            If Users_Check(17) = False Or Width_List.Items.Item(14) = 0 Then .Columns(14).Visible = False

            If Users_Check(8) = False Then .Columns(4).Visible = False

            If Users_Check(16) = False Then .Columns(15).Visible = False

        End With

    End Sub

    ''' <summary>
    ''' The four lists are filled in parallel and read by column index, so they are emptied before
    ''' Read_Records refills them.
    ''' </summary>
    Private Sub Get_Fields()

        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Dim SQLst As String = ""

        Read_Records(SQLst, Field_List, Caption1_List, Caption2_List, Width_List, 125)

    End Sub

    ''' <summary>
    ''' Index 1 reloads DG1 from Stock_G and Index 2 reloads DG2 from ACC_E; any other value does
    ''' nothing. J starts at -1 and rises once per record, so it serves as both the grid row and the
    ''' table row being copied.
    ''' </summary>
    Private Sub Ref(ByVal Index As Integer)

        On Error Resume Next

        Dim J As Integer = -1
        Dim K As Integer
        Dim I As Integer
        Dim Y As Integer

        If Index = 1 Then

            Dim DGF As DataGridView = DG1

            ' Captions come from Caption2_List by column. The alternate layout then swaps the
            ' captions of columns 5 to 9 to match its field order.
            For K = 0 To 15
                DGF.Columns(K).HeaderText = Caption2_List.Items.Item(K)
            Next

            If Users_Check(11) = False Then
                DGF.Columns(5).HeaderText = Caption2_List.Items.Item(6)
                DGF.Columns(6).HeaderText = Caption2_List.Items.Item(7)
                DGF.Columns(7).HeaderText = Caption2_List.Items.Item(5)

                DGF.Columns(8).HeaderText = Caption2_List.Items.Item(9)
                DGF.Columns(9).HeaderText = Caption2_List.Items.Item(8)

            End If

            ' RowCount is read once when the loop starts, so removing row 0 that many times
            ' empties the grid.
            For Y = 0 To DGF.RowCount - 1
                DGF.Rows.RemoveAt(0)
            Next

            DG_Size()
            ' الصنف
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)

            ' Each line with an empty TypeE becomes one row in Num order, and its header shows the
            ' 1-based line number.
            For K = 1 To DS.Tables("Stock_G").Rows.Count

                DGF.RowCount = DGF.RowCount + 1
                J += 1
                DGF.Rows.Item(J).HeaderCell.Value = (J + 1).ToString

                DGF(0, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Stock").ToString
                DGF(1, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("SGroup").ToString
                DGF(2, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Code").ToString
                DGF(3, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Name").ToString
                DGF(4, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("BarCode").ToString
                ' The same fields land in different columns depending on the switch: Serial at 5
                ' and Qty at 8 in one layout, Serial at 7 and Qty at 9 in the other.
                If Users_Check(11) = True Then
                    DGF(5, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Serial").ToString
                    DGF(6, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Mensure").ToString
                    DGF(7, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Color").ToString
                    DGF(8, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Qty").ToString
                    DGF(9, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Type").ToString
                Else
                    DGF(5, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Mensure").ToString
                    DGF(6, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Color").ToString
                    DGF(7, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Serial").ToString
                    DGF(8, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Type").ToString
                    DGF(9, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Qty").ToString
                End If
                DGF(10, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Discount").ToString
                DGF(11, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("VAT").ToString
                DGF(12, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("UPrice").ToString
                DGF(13, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Total").ToString
                DGF(14, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("TVAT").ToString
                DGF(15, J).Value = DS.Tables("Stock_G").Rows.Item(J).Item("Note").ToString


                ' Columns 16 to 18 are looked up, not stored. Column 16 holds the English name for
                ' the code and unit. Column 17 holds the balance for the code, store, Mensure,
                ' Color and unit, with an empty unit in the alternate layout. Column 18 holds
                ' whatever tKg contains at that point.
                DGF(16, J).Value = Read_NameE(DGF(2, J).Value, If(Users_Check(11) = True, DGF(9, J).Value, DGF(8, J).Value))
                If Users_Check(11) = True Then
                    DGF(17, J).Value = Read_Balance(DGF(2, J).Value, DGF(0, J).Value, DGF(6, J).Value, DGF(7, J).Value, DGF(9, J).Value, Pay)
                Else
                    DGF(17, J).Value = Read_Balance(DGF(2, J).Value, DGF(0, J).Value, DGF(5, J).Value, DGF(6, J).Value, "", Pay)
                End If
                DGF(18, J).Value = tKg
            Next

            ' Fifty blank rows follow the loaded lines for new entries, and the table is cleared
            ' so the shared DS does not carry these rows into the next load.
            DGF.RowCount = DGF.RowCount + 50
            DS.Tables("Stock_G").Clear()
        ElseIf Index = 2 Then

            Dim DGE As DataGridView = DG2

            For Y = 0 To DGE.RowCount - 1
                DGE.Rows.RemoveAt(0)
            Next

            Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)

            For I = 1 To DS.Tables("ACC_E").Rows.Count

                DGE.RowCount = DGE.RowCount + 1
                J += 1

                DGE(0, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("Maden").ToString
                DGE(1, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("Daen").ToString
                DGE(2, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("Code").ToString
                DGE(3, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("Name").ToString
                DGE(4, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("Note").ToString
                DGE(5, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("SNumDoc").ToString

                ' Money and SolM appear only when the entry's Money differs from SMoney.Text;
                ' otherwise both cells are left blank.
                If DS.Tables("ACC_E").Rows.Item(J).Item("Money").ToString <> SMoney.Text Then
                    DGE(6, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("Money").ToString
                    DGE(7, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("SolM").ToString
                Else
                    DGE(6, J).Value = ""
                    DGE(7, J).Value = ""
                End If

                DGE(8, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("RMoney").ToString

                DGE(9, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("NumDoc").ToString
                DGE(10, J).Value = DS.Tables("ACC_E").Rows.Item(J).Item("NumInv").ToString


            Next

            DGE.RowCount = DGE.RowCount + 50
            DS.Tables("ACC_E").Clear()
        End If

    End Sub


End Class
