' Lays out and fills the line-item grid DG. Auto_Size calls Get_Fields to load the field, caption
' and width lists, then stretches the form to the main window and moves or grows each control by
' the size change. DG_Size applies the stored widths and hides columns according to the user's
' permission flags. Ref sets headers from Caption2_List, empties the grid, calls DG_Size, and
' loads this record's Stock_G lines. Get_Fields must run before the other two, because they read
' the lists it fills. Users_Check(11) chooses between two column orders for columns 5 to 9, and
' DG_Size and Ref must agree on that order.
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data
Imports System.Data.SqlClient
Imports System.Object

Partial Public Class FrmSNE5
    Inherits System.Windows.Forms.Form

    Private Sub Auto_Size()
        ' Any control that fails to move is skipped silently, and the remaining controls are still
        ' adjusted.
        On Error Resume Next
        Get_Fields()

        Me.Top = 20
        Me.Left = 20
        ' The old size is kept so that Wi1 and Hi1 become the growth. For example, a width of 800
        ' and a ToolStrip1 width of 1240 give a new width of 1200 and Wi1 = 400.
        Dim Wi1 As Integer = Me.Width
        Dim Hi1 As Integer = Me.Height
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        Wi1 = Me.Width - Wi1
        Hi1 = Me.Height - Hi1

        ' Group boxes widen by the full growth. GroupBox3 also moves down by Hi1, so it keeps its
        ' distance from the bottom edge.
        GroupBox2.Width = GroupBox2.Width + Wi1
        GroupBox3.Width = GroupBox3.Width + Wi1
        GroupBox4.Width = GroupBox4.Width + Wi1
        GroupBox3.Top = GroupBox3.Top + Hi1
        ' Wi1 / 2 is a Double division that is converted back to an Integer. With Wi1 = 400, these
        ' header controls shift by 200. An odd Wi1 such as 401 gives 200.5, which rounds to the
        ' even value 200.
        SName.Width = SName.Width + (Wi1 / 2)
        Label9.Left = Label9.Left + (Wi1 / 2)
        CCode.Left = CCode.Left + (Wi1 / 2)
        Customer.Left = Customer.Left + (Wi1 / 2)
        Customer.Width = Customer.Width + (Wi1 / 2)
        Label40.Left = Label40.Left + (Wi1 / 2)
        SMoney.Left = SMoney.Left + (Wi1 / 2)
        Label39.Left = Label39.Left + (Wi1 / 2)
        RMoney.Left = RMoney.Left + (Wi1 / 2)
        SolM.Left = SolM.Left + (Wi1 / 2)

        Label1.Left = Label1.Left + (Wi1 / 2)
        TSale.Left = TSale.Left + (Wi1 / 2)
        ' Controls at the right edge shift by the full Wi1, so their gap to the right side of the
        ' form stays the same.
        Label10.Left = Label10.Left + Wi1
        Discount.Left = Discount.Left + Wi1
        Label13.Left = Label13.Left + Wi1
        Label12.Left = Label12.Left + Wi1
        PayTime.Left = PayTime.Left + Wi1
        Label14.Left = Label14.Left + Wi1

        SP.Left = SP.Left + Wi1
        Audit.Left = Audit.Left + Wi1
        FlowLayoutPanel1.Left = FlowLayoutPanel1.Left + Wi1
        ' The grid absorbs all of the growth in both directions. That is why the controls below
        ' and to the right of it are moved by the same amounts.
        DG.Width = DG.Width + Wi1
        DG.Height = DG.Height + Hi1

        CmdRef.Top = CmdRef.Top + Hi1
        CmdFields.Top = CmdFields.Top + Hi1
        CmdXls.Top = CmdXls.Top + Hi1
        CmdXls1.Top = CmdXls1.Top + Hi1
        CmdQty.Top = CmdQty.Top + Hi1
        CmdFind.Top = CmdFind.Top + Hi1
        CmdCMoney.Top = CmdCMoney.Top + Hi1
        CmdDel.Top = CmdDel.Top + Hi1
        CmdPast.Top = CmdPast.Top + Hi1
        CmdCut.Top = CmdCut.Top + Hi1
        CmdCopy.Top = CmdCopy.Top + Hi1
        CmdInsert.Top = CmdInsert.Top + Hi1
        CmdCDiscount.Top = CmdCDiscount.Top + Hi1


        CmdRef.Left = CmdRef.Left + Wi1
        CmdFields.Left = CmdFields.Left + Wi1
        CmdXls.Left = CmdXls.Left + Wi1
        CmdXls1.Left = CmdXls1.Left + Wi1
        CmdQty.Left = CmdQty.Left + Wi1
        CmdFind.Left = CmdFind.Left + Wi1
        CmdCMoney.Left = CmdCMoney.Left + Wi1
        CmdDel.Left = CmdDel.Left + Wi1
        CmdPast.Left = CmdPast.Left + Wi1
        CmdCut.Left = CmdCut.Left + Wi1
        CmdCopy.Left = CmdCopy.Left + Wi1
        CmdInsert.Left = CmdInsert.Left + Wi1
        CmdCDiscount.Left = CmdCDiscount.Left + Wi1

        Total.Top = Total.Top + Hi1
        SumNum.Top = SumNum.Top + Hi1
        SumLines.Top = SumLines.Top + Hi1
        SumKg.Top = SumKg.Top + Hi1

        Label18.Left = Label18.Left + Wi1
        SalesMan.Left = SalesMan.Left + Wi1
        Note.Width = Note.Width + Wi1


        CmdPrint.Top = CmdPrint.Top + Hi1
        CmdNew.Top = CmdNew.Top + Hi1
        CmdSave.Top = CmdSave.Top + Hi1
        CmdInv.Top = CmdInv.Top + Hi1

        ' CmdExit moves down only and keeps its left position, unlike the other bottom buttons.
        CmdExit.Top = CmdExit.Top + Hi1
        CmdPrint.Left = CmdPrint.Left + Wi1
        CmdSave.Left = CmdSave.Left + Wi1
        CmdInv.Left = CmdInv.Left + Wi1
        CmdNew.Left = CmdNew.Left + Wi1

    End Sub
    Private Sub DG_Size()
        On Error Resume Next
        With DG
            ' CCel_Size is given the grid and Width_List. The branches below then override
            ' individual column widths and visibility.
            CCel_Size(DG, Width_List)
            ' With Users_Check(11) set, columns 5 to 9 hold Serial, Mensure, Color, Qty and Type,
            ' which is the order Ref writes them in.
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
                ' In the other layout, the columns hold Mensure, Color, Serial, Type and Qty. Each
                ' column takes the Width_List entry of the field it now shows. For example, column
                ' 5 (Mensure) uses entry 6.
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

            If Users_Check(20) = False Then 'Discount
                .Columns(10).Visible = False
            End If
            If Users_Check(17) = False Then 'VAT
                .Columns(11).Visible = False
            End If
            ' The column-14 total is hidden either when its permission is off or when its stored
            ' width is 0.
            If Users_Check(17) = False Or Width_List.Items(14) = 0 Then ' TVat
                .Columns(14).Visible = False
            End If
            If Users_Check(8) = False Then
                .Columns(4).Visible = False
            End If
            If Users_Check(16) = False Then
                .Columns(15).Visible = False
            End If
            ' Flag 6 controls both date columns, 16 and 17.
            If Users_Check(6) = False Then 'Date
                .Columns(16).Visible = False
            End If
            If Users_Check(6) = False Then 'Date
                .Columns(17).Visible = False
            End If
            ' Column 18 is the one Ref fills from Read_Balance, and Ref uses the same flag.
            If Users_CheckL(16) = False Then 'رصيد
                .Columns(18).Visible = False
            End If

            If Users_Check(27) = False Then
                .Columns(19).Visible = False
            End If
            ' Column 19 takes whatever width remains after the other columns are sized.
            .Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub
    Private Sub Get_Fields()
        On Error Resume Next
        Dim Str1 As String
        ' The lists are cleared first so that entries from an earlier call are not kept alongside
        ' the new ones.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Str1 = ""

        ' Read_Records fills the four lists in step, so one index refers to the same field in each
        ' list. The key 105 selects this grid's field set.
        Call Read_Records(Str1, Field_List, Caption1_List, Caption2_List, Width_List, 105)
    End Sub

    Private Sub Ref()
        On Error Resume Next
        ' Num starts at -1, so the first increment gives index 0. That index is used both for the
        ' grid row and for the DataTable row.
        Dim Num As Integer = -1
        Dim I, I1 As Integer

        With DG
            ' Headers 0 to 17 come straight from Caption2_List. Columns 18 and above keep their
            ' existing headers.
            For I = 0 To 17
                .Columns(I).HeaderText = Caption2_List.Items(I)
            Next I

            ' In the alternate layout, headers 5 to 9 are permuted in the same way as the widths
            ' in DG_Size and the values in the loop below.
            If Users_Check(11) = False Then
                .Columns(5).HeaderText = Caption2_List.Items(6)
                .Columns(6).HeaderText = Caption2_List.Items(7)
                .Columns(7).HeaderText = Caption2_List.Items(5)
                .Columns(8).HeaderText = Caption2_List.Items(9)
                .Columns(9).HeaderText = Caption2_List.Items(8)
            End If

            ' The loop bound is fixed when the loop starts, so removing row 0 each time clears
            ' every row that existed on entry.
            For I = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next I
            Call DG_Size()
            ' Only lines with an empty TypeE are loaded, in the order of Num. The extra component
            ' lines that CmdInv writes with TypeE 'X' are therefore not shown.
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
            For I1 = 1 To DS.Tables("Stock_G").Rows.Count
                .RowCount = .RowCount + 1
                Num = Num + 1
                .Rows(Num).HeaderCell.Value = (Num + 1).ToString
                .Item(0, Num).Value = DS.Tables("Stock_G").Rows(Num)("Stock").ToString
                .Item(1, Num).Value = DS.Tables("Stock_G").Rows(Num)("SGroup").ToString
                .Item(2, Num).Value = DS.Tables("Stock_G").Rows(Num)("Code").ToString
                .Item(3, Num).Value = DS.Tables("Stock_G").Rows(Num)("Name").ToString
                .Item(4, Num).Value = DS.Tables("Stock_G").Rows(Num)("BarCode").ToString
                If Users_Check(11) = True Then
                    .Item(5, Num).Value = DS.Tables("Stock_G").Rows(Num)("Serial").ToString
                    .Item(6, Num).Value = DS.Tables("Stock_G").Rows(Num)("Mensure").ToString
                    .Item(7, Num).Value = DS.Tables("Stock_G").Rows(Num)("Color").ToString
                    .Item(8, Num).Value = DS.Tables("Stock_G").Rows(Num)("Qty").ToString
                    .Item(9, Num).Value = DS.Tables("Stock_G").Rows(Num)("Type").ToString
                Else
                    .Item(5, Num).Value = DS.Tables("Stock_G").Rows(Num)("Mensure").ToString
                    .Item(6, Num).Value = DS.Tables("Stock_G").Rows(Num)("Color").ToString
                    .Item(7, Num).Value = DS.Tables("Stock_G").Rows(Num)("Serial").ToString
                    .Item(8, Num).Value = DS.Tables("Stock_G").Rows(Num)("Type").ToString
                    .Item(9, Num).Value = DS.Tables("Stock_G").Rows(Num)("Qty").ToString
                End If
                .Item(10, Num).Value = DS.Tables("Stock_G").Rows(Num)("Discount").ToString
                .Item(11, Num).Value = DS.Tables("Stock_G").Rows(Num)("VAT").ToString
                .Item(12, Num).Value = DS.Tables("Stock_G").Rows(Num)("UPrice").ToString
                .Item(13, Num).Value = DS.Tables("Stock_G").Rows(Num)("Total").ToString
                .Item(14, Num).Value = DS.Tables("Stock_G").Rows(Num)("TVAT").ToString
                .Item(15, Num).Value = DS.Tables("Stock_G").Rows(Num)("Note").ToString
                ' The stored date is parsed with CDate and redisplayed as dd/MM/yyyy. If parsing
                ' fails, the statement is skipped and the cell is left unchanged.
                .Item(16, Num).Value = Format(CDate(DS.Tables("Stock_G").Rows(Num)("Date1").ToString), "dd/MM/yyyy")
                .Item(17, Num).Value = Format(CDate(DS.Tables("Stock_G").Rows(Num)("Date2").ToString), "dd/MM/yyyy")

                If Users_Check(11) = True Then
                    If Users_CheckL(16) = True Then ' رصيد
                        ' Read_Balance receives the code, the stock, and the Mensure, Color and
                        ' Type cells for this layout. In the alternate layout, Type is passed as
                        ' an empty string.
                        .Item(18, Num).Value = Read_Balance(.Item(2, Num).Value, .Item(0, Num).Value, .Item(6, Num).Value, .Item(7, Num).Value, .Item(9, Num).Value, Pay.Text)
                    End If
                Else
                    If Users_CheckL(16) = True Then ' رصيد
                        .Item(18, Num).Value = Read_Balance(.Item(2, Num).Value, .Item(0, Num).Value, .Item(5, Num).Value, .Item(6, Num).Value, "", Pay.Text)
                    End If
                End If

                .Item(19, Num).Value = Read_NameE(.Item(2, Num).Value, .Item(9, Num).Value)

                ' Every loaded row gets the same tKg value.
                .Item(20, Num).Value = tKg
            Next I1
            ' Fifty blank rows are appended for new entries. CmdInv skips any row whose code cell
            ' is empty.
            .RowCount = .RowCount + 50
            ' The table is emptied so that DS can be reused without carrying these rows into later
            ' reads.
            DS.Tables("Stock_G").Clear()
        End With
    End Sub


End Class
