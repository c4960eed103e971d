' Lays out the sale form and fills its two grids. Auto_Size first reloads the field lists through
' Get_Fields, then stretches the form to the main window and shifts each control by the change in
' size. Ref later reads those lists by column position for header captions and, through DG_Size,
' for widths. Ref(1) rebuilds DG from the Stock_G rows of record NumRec, and any other index
' rebuilds DG2 from the ACC_E rows of NumQ; both add 50 blank rows at the end. Users_Check(11)
' chooses between two orders for columns 5 to 9, and captions, widths, values and balance lookups
' all follow that choice.
Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The old size is read after the form moves to (20, 20) and before it is stretched, so w and H
    ''' hold only the growth, which is negative when the main window is smaller. Controls on the
    ''' right or bottom edge move by the full delta, stretchable ones grow by it, and the middle
    ''' pairs take half of w. Under On Error Resume Next a failing step is skipped and the rest
    ''' still run.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Dim H As Integer
        Dim w As Integer

        ' The lists are reloaded first, because DG_Size and Ref read them by column position.
        Call Get_Fields()

        Me.Top = 20
        Me.Left = 20

        w = Me.Width
        H = Me.Height

        ' Example: a toolbar 1240 wide and a main window 900 high give a 1200 by 860 form; if it
        ' was 1000 by 700 before, w = 200 and H = 160.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        H = Me.Height - H
        w = Me.Width - w

        Me.GroupBox2.Width = Me.GroupBox2.Width + w
        Me.GroupBox3.Width = Me.GroupBox3.Width + w
        Me.GroupBox4.Width = Me.GroupBox4.Width + w


        Me.GroupBox3.Top = Me.GroupBox3.Top + H


        Me.Label11.Left = Me.Label11.Left + w


        Me.SCode.Left = Me.SCode.Left + w

        ' w / 2 is floating-point division, and the sum is rounded when stored back in the Integer
        ' property. With w = 200, SName moves 100 right and widens by 100, so its right edge still
        ' moves by the full w.
        Me.SName.Left = Me.SName.Left + w / 2
        Me.SName.Width = Me.SName.Width + w / 2

        Me.Label9.Left = Me.Label9.Left + w / 2
        Me.Customer.Width = Me.Customer.Width + w / 2


        Me.Label6.Left = Me.Label6.Left + w
        Me.SDate.Left = Me.SDate.Left + w
        Me.Label4.Left = Me.Label4.Left + w
        Me.Pay.Left = Me.Pay.Left + w
        Me.Label7.Left = Me.Label7.Left + w
        Me.TPay.Left = Me.TPay.Left + w

        Me.Label40.Left = Me.Label40.Left + w / 2
        Me.SMoney.Left = Me.SMoney.Left + w / 2

        Me.Label39.Left = Me.Label39.Left + w / 2
        Me.RMoney.Left = Me.RMoney.Left + w / 2

        Me.SolM.Left = Me.SolM.Left + w / 2


        Me.Label1.Left = Me.Label1.Left + w / 2
        Me.TSale.Left = Me.TSale.Left + w / 2

        Me.FlowLayoutPanel1.Left = Me.FlowLayoutPanel1.Left + w

        Me.DG.Width = Me.DG.Width + w

        Me.DG.Height = Me.DG.Height + H

        ' Buttons under the grid move down by H and right by w, which keeps them at the grid's
        ' bottom-right corner.
        Me.CmdRef.Top = Me.CmdRef.Top + H
        Me.CmdFields.Top = Me.CmdFields.Top + H
        Me.CmdXls.Top = Me.CmdXls.Top + H
        Me.CmdXls1.Top = Me.CmdXls1.Top + H
        Me.CmdQty.Top = Me.CmdQty.Top + H
        Me.CmdFind.Top = Me.CmdFind.Top + H
        Me.CmdCMoney.Top = Me.CmdCMoney.Top + H
        Me.CmdDel.Top = Me.CmdDel.Top + H
        Me.CmdPast.Top = Me.CmdPast.Top + H
        Me.CmdCut.Top = Me.CmdCut.Top + H
        Me.CmdCopy.Top = Me.CmdCopy.Top + H
        Me.CmdInsert.Top = Me.CmdInsert.Top + H
        Me.CmdCDiscount.Top = Me.CmdCDiscount.Top + H

        Me.CmdRef.Left = Me.CmdRef.Left + w
        Me.CmdFields.Left = Me.CmdFields.Left + w
        Me.CmdXls.Left = Me.CmdXls.Left + w
        Me.CmdXls1.Left = Me.CmdXls1.Left + w
        Me.CmdQty.Left = Me.CmdQty.Left + w
        Me.CmdFind.Left = Me.CmdFind.Left + w
        Me.CmdCMoney.Left = Me.CmdCMoney.Left + w
        Me.CmdDel.Left = Me.CmdDel.Left + w
        Me.CmdPast.Left = Me.CmdPast.Left + w
        Me.CmdCut.Left = Me.CmdCut.Left + w
        Me.CmdCopy.Left = Me.CmdCopy.Left + w
        Me.CmdInsert.Left = Me.CmdInsert.Left + w
        Me.CmdCDiscount.Left = Me.CmdCDiscount.Left + w

        Me.Total.Top = Me.Total.Top + H

        Me.SumNum.Top = Me.SumNum.Top + H
        Me.SumLines.Top = Me.SumLines.Top + H
        Me.SumKg.Top = Me.SumKg.Top + H

        Me.Label20.Left = Me.Label20.Left + w
        Me.SolH.Left = Me.SolH.Left + w
        Me.Label19.Left = Me.Label19.Left + w
        Me.SolOther.Left = Me.SolOther.Left + w
        Me.Label24.Left = Me.Label24.Left + w
        Me.SolD.Left = Me.SolD.Left + w
        Me.Label21.Left = Me.Label21.Left + w
        Me.SolPay.Left = Me.SolPay.Left + w

        Me.Label18.Left = Me.Label18.Left + w
        Me.SalesMan.Left = Me.SalesMan.Left + w

        Me.Label17.Left = Me.Label17.Left + w
        ' Note widens instead of moving, so its right end and Label17 both shift by w.
        Me.Note.Width = Me.Note.Width + w

        Me.CmdPrint.Top = Me.CmdPrint.Top + H
        Me.CmdNew.Top = Me.CmdNew.Top + H
        Me.CmdSave.Top = Me.CmdSave.Top + H
        Me.CmdExit.Top = Me.CmdExit.Top + H

        Me.CmdPrint.Left = Me.CmdPrint.Left + w
        Me.CmdSave.Left = Me.CmdSave.Left + w
        Me.CmdNew.Left = Me.CmdNew.Left + w


    End Sub
    ''' <summary>
    ''' CCel_Size sets widths first. In the alternate layout (Users_Check(11) false), the widths of
    ''' columns 5 to 9 are then overwritten from swapped Width_List entries, so each width follows
    ''' its field and not its position, matching the caption swap in Ref.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        Dim DG1 As DataGridView = DG
        Call CCel_Size(DG, Width_List)
        ' Flags follow the field, not the column. Flag 25 hides Mensure and flag 26 hides Color,
        ' which are columns 6 and 7 here and columns 5 and 6 in the other layout.
        If Users_Check(11) Then
            If Not Users_Check(7) Then DG1.Columns(5).Visible = False
            If Not Users_Check(25) Then DG1.Columns(6).Visible = False
            If Not Users_Check(26) Then DG1.Columns(7).Visible = False
        Else
            ' Example: column 5 holds Mensure in this layout, which is field 6 of the first
            ' layout, so it takes Width_List.Items(6); column 9 holds Qty and takes item 8.
            DG1.Columns(5).Width = Width_List.Items(6)
            DG1.Columns(6).Width = Width_List.Items(7)
            DG1.Columns(7).Width = Width_List.Items(5)
            DG1.Columns(8).Width = Width_List.Items(9)
            DG1.Columns(9).Width = Width_List.Items(8)

            If Not Users_Check(25) Then DG1.Columns(5).Visible = False
            If Not Users_Check(26) Then DG1.Columns(6).Visible = False
        End If
        If Not Users_Check(8) Then DG1.Columns(4).Visible = False
        If Not Users_Check(16) Then DG1.Columns(15).Visible = False 'Note
        If Not Users_Check(6) Then DG1.Columns(16).Visible = False 'Date1
        If Not Users_Check(6) Then DG1.Columns(17).Visible = False 'Date2

        If Not Users_CheckL(16) Then DG1.Columns(18).Visible = False 'Qty Balance
        If Not Users_Check(27) Then DG1.Columns(19).Visible = False 'Name E
        ' Column 19 takes whatever width is left, so extra grid width from Auto_Size goes to it.
        DG1.Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        ' Columns 10, 11 and 14 (Discount, VAT and TVAT in Ref) are always hidden but still carry
        ' their values.
        DG1.Columns(10).Visible = False
        DG1.Columns(11).Visible = False
        DG1.Columns(14).Visible = False
        DG1 = Nothing
    End Sub

    ''' <summary>
    ''' The four parallel lists are cleared before Read_Records refills them, so a repeated call
    ''' does not append a second copy. Entry n of each list describes grid column n.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Dim Filter As String
        Filter = ""
        Read_Records(Filter, Field_List, Caption1_List, Caption2_List, Width_List, 5)
    End Sub

    ''' <summary>
    ''' Y starts at -1 and is advanced before each row is written, so it is the 0-based index of
    ''' both the new grid row and the matching DataTable row; i only counts.
    ''' </summary>
    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        Dim Y As Integer = -1
        Dim i As Integer
        Dim X As Integer
        Dim K As Integer
        If Index = 1 Then
            With DG
                ' Captions are set in the first layout's order. In the alternate layout, columns 5
                ' to 9 are then re-captioned from swapped entries, the same swap used for widths
                ' and values.
                For X = 0 To 17
                    .Columns(X).HeaderText = Caption2_List.Items(X)
                Next
                If Not Users_Check(11) Then
                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If
                ' The bound is read once, so each pass removes whatever row is now first.
                For K = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                Call DG_Size()
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
                For i = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount = .RowCount + 1
                    Y = Y + 1
                    ' The row header shows a 1-based line number: Y = 0 is labelled 1.
                    .Rows(Y).HeaderCell.Value = (Y + 1).ToString
                    .Item(0, Y).Value = DS.Tables("Stock_G").Rows(Y)("Stock").ToString
                    .Item(1, Y).Value = DS.Tables("Stock_G").Rows(Y)("SGroup").ToString
                    .Item(2, Y).Value = DS.Tables("Stock_G").Rows(Y)("Code").ToString
                    .Item(3, Y).Value = DS.Tables("Stock_G").Rows(Y)("Name").ToString
                    .Item(4, Y).Value = DS.Tables("Stock_G").Rows(Y)("BarCode").ToString
                    If Users_Check(11) Then
                        .Item(5, Y).Value = DS.Tables("Stock_G").Rows(Y)("Serial").ToString
                        .Item(6, Y).Value = DS.Tables("Stock_G").Rows(Y)("Mensure").ToString
                        .Item(7, Y).Value = DS.Tables("Stock_G").Rows(Y)("Color").ToString
                        .Item(8, Y).Value = DS.Tables("Stock_G").Rows(Y)("Qty").ToString
                        .Item(9, Y).Value = DS.Tables("Stock_G").Rows(Y)("Type").ToString
                    Else
                        ' In the alternate layout the same fields are used, but Serial moves to 7
                        ' and Type and Qty swap places.
                        .Item(5, Y).Value = DS.Tables("Stock_G").Rows(Y)("Mensure").ToString
                        .Item(6, Y).Value = DS.Tables("Stock_G").Rows(Y)("Color").ToString
                        .Item(7, Y).Value = DS.Tables("Stock_G").Rows(Y)("Serial").ToString
                        .Item(8, Y).Value = DS.Tables("Stock_G").Rows(Y)("Type").ToString
                        .Item(9, Y).Value = DS.Tables("Stock_G").Rows(Y)("Qty").ToString
                    End If
                    .Item(10, Y).Value = DS.Tables("Stock_G").Rows(Y)("Discount").ToString
                    .Item(11, Y).Value = DS.Tables("Stock_G").Rows(Y)("VAT").ToString
                    .Item(12, Y).Value = DS.Tables("Stock_G").Rows(Y)("UPrice").ToString
                    .Item(13, Y).Value = DS.Tables("Stock_G").Rows(Y)("Total").ToString
                    .Item(14, Y).Value = DS.Tables("Stock_G").Rows(Y)("TVAT").ToString
                    .Item(15, Y).Value = DS.Tables("Stock_G").Rows(Y)("Note").ToString
                    ' CDate fails on an empty or unparseable date; the error is skipped and the
                    ' cell is left without a value.
                    .Item(16, Y).Value = Format(CDate(DS.Tables("Stock_G").Rows(Y)("Date1").ToString), "yyyy/MM/dd")
                    .Item(17, Y).Value = Format(CDate(DS.Tables("Stock_G").Rows(Y)("Date2").ToString), "yyyy/MM/dd")
                    If Users_Check(11) Then
                        If Users_CheckL(16) Then
                            ' The balance lookup reads the code, stock, Mensure, Color and Type
                            ' cells just written, plus Pay.Text. The alternate layout passes an
                            ' empty string for Type.
                            .Item(18, Y).Value = Read_Balance(.Item(2, Y).Value, .Item(0, Y).Value, .Item(6, Y).Value, .Item(7, Y).Value, .Item(9, Y).Value, Me.Pay.Text)
                        End If
                    Else
                        If Users_CheckL(16) Then
                            .Item(18, Y).Value = Read_Balance(.Item(2, Y).Value, .Item(0, Y).Value, .Item(5, Y).Value, .Item(6, Y).Value, "", Me.Pay.Text)
                        End If
                    End If
                    .Item(19, Y).Value = Read_NameE(.Item(2, Y).Value, .Item(9, Y).Value)
                    .Item(20, Y).Value = tKg
                Next
                ' After the data, 50 empty lines are appended for entry. Clearing the table then
                ' leaves DS empty for the next load.
                .RowCount = .RowCount + 50
                DS.Tables("Stock_G").Clear()
            End With
        Else
            With DG2
                For K = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                For i = 1 To DS.Tables("ACC_E").Rows.Count
                    .RowCount = .RowCount + 1
                    Y = Y + 1
                    .Item(0, Y).Value = DS.Tables("ACC_E").Rows(Y)("Maden").ToString
                    .Item(1, Y).Value = DS.Tables("ACC_E").Rows(Y)("Daen").ToString
                    .Item(2, Y).Value = DS.Tables("ACC_E").Rows(Y)("Code").ToString
                    .Item(3, Y).Value = DS.Tables("ACC_E").Rows(Y)("Name").ToString
                    .Item(4, Y).Value = DS.Tables("ACC_E").Rows(Y)("Note").ToString
                    .Item(5, Y).Value = DS.Tables("ACC_E").Rows(Y)("SNumDoc").ToString
                    'Check Money For Customer
                    If DS.Tables("ACC_E").Rows(Y)("Money").ToString <> SMoney.Text Then
                        ' Money and SolM are shown only when the row's Money text differs from
                        ' SMoney.Text. This is a plain string comparison, so "5" and "5.0" count
                        ' as different.
                        .Item(6, Y).Value = DS.Tables("ACC_E").Rows(Y)("Money").ToString
                        .Item(7, Y).Value = DS.Tables("ACC_E").Rows(Y)("SolM").ToString
                    Else
                        .Item(6, Y).Value = ""
                        .Item(7, Y).Value = ""
                    End If
                    .Item(8, Y).Value = DS.Tables("ACC_E").Rows(Y)("RMoney").ToString
                    .Item(9, Y).Value = DS.Tables("ACC_E").Rows(Y)("NumDoc").ToString
                    .Item(10, Y).Value = DS.Tables("ACC_E").Rows(Y)("NumInv").ToString
                Next
                .RowCount = .RowCount + 50
                DS.Tables("ACC_E").Clear()
            End With
        End If
    End Sub
End Class
