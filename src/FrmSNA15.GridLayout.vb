' Fits the form to the main window and lays out and fills the grids. Auto_Size loads the field
' lists through Get_Fields, resizes the form and shifts each control by the width and height
' change. DG_Size applies column widths from Width_List and hides columns according to user flags.
' Ref(1) rebuilds DG's headers and rows from Stock_G for NumRec, and any other index rebuilds DG2
' from ACC_E for NumQ. Columns 5 to 9 follow two orders chosen by Users_Check(11), applied the
' same way to headers, widths and data, so Get_Fields must run before DG_Size and Ref.
Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

    Private Sub Auto_Size()

        On Error Resume Next

        ' Get_Fields runs first, so the width and caption lists are ready for DG_Size and Ref.
        Get_Fields()

        Me.Top = 20
        Me.Left = 20

        Dim Old_Width As Integer, Old_Height As Integer
        Old_Width = Me.Width
        Old_Height = Me.Height

        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        Dim DWidth As Integer, DHeight As Integer
        ' The deltas are the new size minus the old one. For example, an old width of 900 with a
        ' ToolStrip1 width of 1240 gives a new width of 1200 and a DWidth of 300.
        DHeight = Me.Height - Old_Height
        DWidth = Me.Width - Old_Width

        ' Controls on the right edge move by the full DWidth. Middle controls move by DWidth / 2,
        ' a Double that is rounded when stored into an Integer property. For example, a DWidth of
        ' 301 gives 150.5, which rounds to 150.
        GroupBox2.Width += DWidth
        GroupBox3.Width += DWidth
        GroupBox4.Width += DWidth

        ' GroupBox3 moves down by DHeight while DG grows by DHeight, so the grid fills the extra
        ' height above the bottom section.
        GroupBox3.Top += DHeight

        Label11.Left += DWidth
        SCode.Left += DWidth
        SName.Left += DWidth / 2
        SName.Width += DWidth / 2

        Label9.Left += DWidth / 2
        CCode.Left += DWidth / 2
        Customer.Width += DWidth / 2

        Label6.Left += DWidth
        SDate.Left += DWidth

        Label4.Left += DWidth
        Pay.Left += DWidth

        Label7.Left += DWidth
        TPay.Left += DWidth

        Label40.Left += DWidth / 2
        SMoney.Left += DWidth / 2

        Label39.Left += DWidth / 2
        RMoney.Left += DWidth / 2

        SolM.Left += DWidth / 2
        Label1.Left += DWidth / 2
        TSale.Left += DWidth / 2

        FlowLayoutPanel1.Left += DWidth

        DG.Width += DWidth
        DG.Height += DHeight


        CmdRef.Top += DHeight
        CmdFields.Top += DHeight
        CmdXls.Top += DHeight
        CmdXls1.Top += DHeight
        CmdQty.Top += DHeight
        CmdFind.Top += DHeight
        CmdCMoney.Top += DHeight

        CmdDel.Top += DHeight
        CmdPast.Top += DHeight
        CmdCut.Top += DHeight
        CmdCopy.Top += DHeight
        CmdInsert.Top += DHeight
        CmdCDiscount.Top += DHeight

        CmdRef.Left += DWidth
        CmdFields.Left += DWidth
        CmdXls.Left += DWidth
        CmdXls1.Left += DWidth
        CmdQty.Left += DWidth
        CmdFind.Left += DWidth
        CmdCMoney.Left += DWidth

        CmdDel.Left += DWidth
        CmdPast.Left += DWidth
        CmdCut.Left += DWidth
        CmdCopy.Left += DWidth
        CmdInsert.Left += DWidth
        CmdCDiscount.Left += DWidth

        Total.Top += DHeight
        SumNum.Top += DHeight
        SumLines.Top += DHeight
        SumKg.Top += DHeight

        Label20.Left += DWidth
        SolH.Left += DWidth

        Label19.Left += DWidth
        SolOther.Left += DWidth

        Label24.Left += DWidth
        SolD.Left += DWidth

        Label21.Left += DWidth
        SolPay.Left += DWidth

        Label18.Left += DWidth
        SalesMan.Left += DWidth

        Label17.Left += DWidth
        Note.Width += DWidth

        ' CmdBillPrint and CmdExit only move down. They are not moved sideways like the other
        ' bottom buttons.
        CmdPrint.Top += DHeight
        CmdNew.Top += DHeight
        CmdSave.Top += DHeight
        CmdInv.Top += DHeight
        CmdBillPrint.Top += DHeight
        CmdExit.Top += DHeight

        CmdPrint.Left += DWidth
        CmdSave.Left += DWidth
        CmdInv.Left += DWidth
        CmdNew.Left += DWidth

    End Sub

    Private Sub DG_Size()

        On Error Resume Next

        With DG

            ' CCel_Size applies Width_List to the columns first. The branch below then overrides
            ' columns 5 to 9 for the alternate layout.
            CCel_Size(DG, Width_List)

            If Users_Check(11) Then
                If Not Users_Check(7) Then .Columns(5).Visible = False
                If Not Users_Check(25) Then .Columns(6).Visible = False
                If Not Users_Check(26) Then .Columns(7).Visible = False
            Else
                ' Without Users_Check(11), columns 5 to 9 show Mensure, Color, Serial, Type and
                ' Qty, so each takes the width stored for that field. For example, column 5
                ' (Mensure) uses Width_List item 6.
                .Columns(5).Width = Width_List.Items(6)
                .Columns(6).Width = Width_List.Items(7)
                .Columns(7).Width = Width_List.Items(5)
                .Columns(8).Width = Width_List.Items(9)
                .Columns(9).Width = Width_List.Items(8)
                If Not Users_Check(25) Then .Columns(5).Visible = False
                If Not Users_Check(26) Then .Columns(6).Visible = False
            End If

            If Not Users_Check(8) Then .Columns(4).Visible = False
            If Not Users_Check(16) Then .Columns(15).Visible = False
            If Not Users_Check(6) Then .Columns(16).Visible = False
            If Not Users_Check(6) Then .Columns(17).Visible = False

            If Not Users_CheckL(16) Then .Columns(18).Visible = False
            If Not Users_Check(27) Then .Columns(19).Visible = False

            ' Column 19 fills whatever width the other columns leave.
            .Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

            ' Columns 10, 11 and 14 (Discount, VAT and TVAT in Ref) are always hidden but still
            ' filled with data.
            .Columns(10).Visible = False
            .Columns(11).Visible = False
            .Columns(14).Visible = False

        End With

    End Sub

    Private Sub Get_Fields()

        On Error Resume Next

        ' All four lists are cleared first, so Read_Records refills them from empty and does not
        ' add to what they already hold.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Dim Stitle As String = ""
        Call Read_Records(Stitle, Field_List, Caption1_List, Caption2_List, Width_List, 5)

    End Sub

    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next

        Dim i As Integer
        ' j starts at -1 and grows by one per loaded row, so it is both the grid row and the
        ' DataTable row index. The loop counter i only counts the iterations.
        Dim j As Integer = -1
        If Index = 1 Then
            With DG
                ' Headers 0 to 17 come from Caption2_List in field order. The block below swaps
                ' headers 5 to 9 for the alternate layout, using the same mapping as DG_Size.
                For i = 0 To 17
                    .Columns(i).HeaderText = Caption2_List.Items(i)
                Next i

                If Not Users_Check(11) Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If

                For i = 0 To .RowCount - 1
                    ' Removes row 0 once per original row. The loop's upper bound is evaluated
                    ' once, so the count does not shrink while rows are removed.
                    .Rows.RemoveAt(0)
                Next i

                DG_Size()
                ' Only Stock_G rows with an empty TypeE are loaded, in Num order.
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
                For i = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount += 1
                    j = j + 1
                    ' The row header shows a one-based line number.
                    .Rows(j).HeaderCell.Value = (j + 1).ToString

                    .Item(0, j).Value = DS.Tables("Stock_G").Rows(j).Item("Stock").ToString
                    .Item(1, j).Value = DS.Tables("Stock_G").Rows(j).Item("SGroup").ToString
                    .Item(2, j).Value = DS.Tables("Stock_G").Rows(j).Item("Code").ToString
                    .Item(3, j).Value = DS.Tables("Stock_G").Rows(j).Item("Name").ToString

                    .Item(4, j).Value = DS.Tables("Stock_G").Rows(j).Item("BarCode").ToString
                    If Users_Check(11) Then
                        .Item(5, j).Value = DS.Tables("Stock_G").Rows(j).Item("Serial").ToString
                        .Item(6, j).Value = DS.Tables("Stock_G").Rows(j).Item("Mensure").ToString
                        .Item(7, j).Value = DS.Tables("Stock_G").Rows(j).Item("Color").ToString
                        .Item(8, j).Value = DS.Tables("Stock_G").Rows(j).Item("Qty").ToString
                        .Item(9, j).Value = DS.Tables("Stock_G").Rows(j).Item("Type").ToString
                    Else
                        .Item(5, j).Value = DS.Tables("Stock_G").Rows(j).Item("Mensure").ToString
                        .Item(6, j).Value = DS.Tables("Stock_G").Rows(j).Item("Color").ToString
                        .Item(7, j).Value = DS.Tables("Stock_G").Rows(j).Item("Serial").ToString
                        .Item(8, j).Value = DS.Tables("Stock_G").Rows(j).Item("Type").ToString
                        .Item(9, j).Value = DS.Tables("Stock_G").Rows(j).Item("Qty").ToString

                    End If


                    .Item(10, j).Value = DS.Tables("Stock_G").Rows(j).Item("Discount").ToString
                    .Item(11, j).Value = DS.Tables("Stock_G").Rows(j).Item("VAT").ToString
                    .Item(12, j).Value = DS.Tables("Stock_G").Rows(j).Item("UPrice").ToString
                    .Item(13, j).Value = DS.Tables("Stock_G").Rows(j).Item("Total").ToString
                    .Item(14, j).Value = DS.Tables("Stock_G").Rows(j).Item("TVAT").ToString
                    .Item(15, j).Value = DS.Tables("Stock_G").Rows(j).Item("Note").ToString
                    ' Date1 and Date2 are parsed with CDate from their string form and shown as
                    ' yyyy/MM/dd.
                    .Item(16, j).Value = Format(CDate(DS.Tables("Stock_G").Rows(j).Item("Date1").ToString), "yyyy/MM/dd")

                    .Item(17, j).Value = Format(CDate(DS.Tables("Stock_G").Rows(j).Item("Date2").ToString), "yyyy/MM/dd")

                    If Users_Check(11) Then
                        ' Column 18 is filled only when Users_CheckL(16) is set. Read_Balance gets
                        ' the Mensure and Color cells from the columns of the active layout.
                        ' Without Users_Check(11), an empty string is passed for Type, because no
                        ' column holds Type in that layout.
                        If Users_CheckL(16) Then .Item(18, j).Value = Read_Balance(.Item(2, j).Value, .Item(0, j).Value, .Item(6, j).Value, .Item(7, j).Value, .Item(9, j).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) Then .Item(18, j).Value = Read_Balance(.Item(2, j).Value, .Item(0, j).Value, .Item(5, j).Value, .Item(6, j).Value, "", Pay.Text)
                    End If

                    ' Column 9 is passed whatever it holds in the active layout, Type or Qty.
                    ' Column 20 gets the current value of tKg.
                    .Item(19, j).Value = Read_NameE(.Item(2, j).Value, .Item(9, j).Value)
                    .Item(20, j).Value = tKg

                Next i
                ' Fifty blank rows are added after the data so lines can be typed in, and the
                ' Stock_G table is emptied for the next load.
                .RowCount += 50
                DS.Tables("Stock_G").Clear()
            End With

        Else
            With DG2
                For i = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next i
                Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                For i = 1 To DS.Tables("ACC_E").Rows.Count
                    .RowCount += 1
                    j = j + 1
                    .Item(0, j).Value = DS.Tables("ACC_E").Rows(j).Item("Maden").ToString
                    .Item(1, j).Value = DS.Tables("ACC_E").Rows(j).Item("Daen").ToString
                    .Item(2, j).Value = DS.Tables("ACC_E").Rows(j).Item("Code").ToString
                    .Item(3, j).Value = DS.Tables("ACC_E").Rows(j).Item("Name").ToString
                    .Item(4, j).Value = DS.Tables("ACC_E").Rows(j).Item("Note").ToString
                    .Item(5, j).Value = DS.Tables("ACC_E").Rows(j).Item("SNumDoc").ToString

                    ' Columns 6 and 7 show the entry's Money and SolM only when its Money differs
                    ' from SMoney.Text. Otherwise they are left blank.
                    If DS.Tables("ACC_E").Rows(j).Item("Money").ToString <> SMoney.Text Then
                        .Item(6, j).Value = DS.Tables("ACC_E").Rows(j).Item("Money").ToString
                        .Item(7, j).Value = DS.Tables("ACC_E").Rows(j).Item("SolM").ToString
                    Else
                        .Item(6, j).Value = ""
                        .Item(7, j).Value = ""
                    End If

                    .Item(8, j).Value = DS.Tables("ACC_E").Rows(j).Item("RMoney").ToString
                    .Item(9, j).Value = DS.Tables("ACC_E").Rows(j).Item("NumDoc").ToString
                    .Item(10, j).Value = DS.Tables("ACC_E").Rows(j).Item("NumInv").ToString

                Next i
                ' As with DG, fifty blank rows are added and the ACC_E table is emptied after
                ' filling.
                .RowCount += 50
                DS.Tables("ACC_E").Clear()
            End With

        End If

    End Sub

End Class
