' Sizes FrmSNE12 to fit the main window and fills its two grids from the database. Auto_Size first
' calls Get_Fields, which reloads the field, caption and width lists. DG_Size and Ref later read
' those lists by index. Auto_Size then moves or stretches each control by how much the form grew.
' Ref(1) clears DG, sets its headers, calls DG_Size and refills DG from the Stock_G lines of
' record NumRec; any other index refills DG2 from the ACC_E lines of NumQ. Both grids share the DS
' data set, and DG columns 5 to 9 swap meaning with Users_Check(11).
Imports System.Data.OleDb
Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resizes the form to fill the main window, then moves each control by the change. Controls at
    ''' the right edge move by the full width gain, controls in the middle band by half of it, and
    ''' controls below the grid by the height gain. For example, growing from 800 to 1000 wide and
    ''' from 500 to 600 high gives Width = 200 and High = 100. Discount then moves right 200,
    ''' Customer moves right 100 and grows 100, and CmdSave moves right 200 and down 100.
    ''' </summary>
    Private Sub Auto_Size()
        ' With errors skipped, a control that fails to move does not stop the rest of the layout.
        On Error Resume Next
        ' These locals shadow the form's own size names; first they hold the old size, later the
        ' difference.
        Dim High As Integer
        Dim Width As Integer
        ' The field and width lists must be loaded before DG_Size or Ref read them by index.
        Get_Fields()
        Top = 20
        Left = 20

        ' Taken before the resize so that the growth can be computed below.
        Width = Me.Width
        High = Me.Height
        ' The form is made 40 pixels narrower than the main tool strip and 40 shorter than the
        ' main window, and is set 20 pixels in from the top-left.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        ' From here High and Width hold the growth, not sizes. A smaller main window gives
        ' negative values, which move controls back left and up.
        High = Me.Height - High
        Width = Me.Width - Width


        GroupBox2.Width += Width
        GroupBox3.Width += Width
        GroupBox4.Width += Width
        GroupBox3.Top += High
        '*************************
        SName.Width += Width / 2

        ' Width / 2 is floating division; the result is turned back into whole pixels when it is
        ' added to the Integer Left or Width property.
        Label9.Left += Width / 2
        CCode.Left += Width / 2
        Customer.Left += Width / 2
        Customer.Width += Width / 2
        '********************************
        Label40.Left += Width / 2
        SMoney.Left += Width / 2
        '''''''''''''''''''''''''''''''''''''''''''
        Label39.Left += Width / 2
        RMoney.Left += Width / 2
        '''''''''''''''''''''''''''''''''''''''''''
        SolM.Left += Width / 2
        Label1.Left += Width / 2
        TSale.Left += Width / 2
        '''''''''''''''''''''''''''''''''''''''''''
        Label10.Left += Width
        Discount.Left += Width
        Label13.Left += Width
        Label12.Left += Width
        PayTime.Left += Width
        Label14.Left += Width
        SP.Left += Width
        Audit.Left += Width
        FlowLayoutPanel1.Left += Width
        '************************************************
        DG.Width += Width
        DG.Height += High
        CmdRef.Top += High
        CmdFields.Top += High
        CmdXls.Top += High
        CmdXls1.Top += High
        CmdQty.Top += High
        CmdFind.Top += High
        CmdCMoney.Top += High
        CmdDel.Top += High

        CmdPast.Top += High
        CmdCut.Top += High
        CmdCopy.Top += High
        CmdInsert.Top += High
        CmdCDiscount.Top += High
        '''''''''''''''''
        CmdRef.Left += Width
        CmdFields.Left += Width
        CmdXls.Left += Width
        CmdXls1.Left += Width
        CmdQty.Left += Width
        CmdFind.Left += Width
        CmdCMoney.Left += Width
        CmdDel.Left += Width

        CmdPast.Left += Width
        CmdCut.Left += Width
        CmdCopy.Left += Width
        CmdInsert.Left += Width
        CmdCDiscount.Left += Width
        '*****************************************
        Total.Top += High
        SumNum.Top += High
        SumLines.Top += High
        SumKg.Top += High
        '*****************************************
        Label15.Left += Width
        Balance.Left += Width


        ' Only the note box stretches here; the buttons beneath it move down, and only some of
        ' them also move right.
        Note.Width += Width
        CmdPrint.Top += High
        CmdNew.Top += High
        CmdSave.Top += High
        CmdBillPrint.Top += High
        CmdExit.Top += High
        CmdPrint.Left += Width
        CmdSave.Left += Width
        CmdNew.Left += Width


    End Sub

    ''' <summary>
    ''' Applies the stored column widths and hides the columns the user's permission checks exclude.
    ''' When Users_Check(11) is false, columns 5 to 9 take the widths of fields 6, 7, 5, 9 and 8.
    ''' This is the same remapping that Ref uses for their headers and values, so each width follows
    ''' the data placed in that column.
    ''' </summary>
    Private Sub DG_Size()
        On Error Resume Next
        With DG
            CCel_Size(DG, Width_List)
            ' The mode flag also changes which check guards which column. In mode 11, column 5
            ' holds Serial and follows check 7, while Mensure and Color sit in columns 6 and 7.
            ' Otherwise Mensure and Color sit in columns 5 and 6, and they keep checks 25 and 26.
            If Users_Check(11) Then
                If Not Users_Check(7) Then
                    .Columns(5).Visible = False
                End If
                If Not Users_Check(25) Then
                    .Columns(6).Visible = False
                End If
                If Not Users_Check(26) Then
                    .Columns(7).Visible = False
                End If
            Else
                .Columns(5).Width = Width_List.Items(6)
                .Columns(6).Width = Width_List.Items(7)
                .Columns(7).Width = Width_List.Items(5)
                .Columns(8).Width = Width_List.Items(9)
                .Columns(9).Width = Width_List.Items(8)
                If Not Users_Check(25) Then
                    .Columns(5).Visible = False
                End If
                If Not Users_Check(26) Then
                    .Columns(6).Visible = False
                End If
            End If
            If Not Users_Check(20) Then
                .Columns(10).Visible = False
            End If
            If Not Users_Check(17) Then
                .Columns(11).Visible = False
            End If
            ' Column 14 is hidden either by the same check as column 11 or when its stored width
            ' is zero.
            If Not Users_Check(17) Or Width_List.Items(14) = 0 Then
                .Columns(14).Visible = False
            End If
            If Not Users_Check(8) Then
                .Columns(4).Visible = False
            End If
            If Not Users_Check(16) Then
                .Columns(15).Visible = False
            End If
            If Not Users_Check(6) Then
                .Columns(16).Visible = False
            End If
            ' Columns 16 and 17, the two date columns, are both governed by check 6.
            If Not Users_Check(6) Then
                .Columns(17).Visible = False
            End If
            ' Column 18 uses Users_CheckL(16), the same flag that decides whether Ref and the item
            ' routines fill the balance into it.
            If Not Users_CheckL(16) Then
                .Columns(18).Visible = False
            End If
            If Not Users_Check(27) Then
                .Columns(19).Visible = False
            End If
            ' Column 19 takes up any leftover width, so the grid shows no empty band at the right.
            .Columns(19).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub

    ''' <summary>
    ''' Empties the four lists, then refills them together through Read_Records, passing 105. Index
    ''' n in each list then describes the same grid field. Clearing first stops repeated calls from
    ''' appending duplicate entries.
    ''' </summary>
    Private Sub Get_Fields()
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Dim Str1 As String = ""
        Call Read_Records(Str1, Field_List, Caption1_List, Caption2_List, Width_List, 105)
    End Sub


    ''' <summary>
    ''' Reloads a grid from the database. Index 1 refreshes DG with the Stock_G lines of NumRec
    ''' whose TypeE is empty, ordered by Num; any other value refreshes DG2 with the ACC_E lines of
    ''' NumQ. Each table row is copied to the grid row with the same index. After that, 50 blank
    ''' rows are added for new entries, and the table is cleared so the next read starts empty.
    ''' </summary>
    Private Sub Ref(ByVal Index As Integer)
        On Error Resume Next
        Dim I2 As Integer, I1 As Integer

        ' Da1 is both the grid row and the table row index. It starts at -1 so that the first
        ' increment lands on row 0.
        Dim Da1 As Integer = (-1)

        If Index = 1 Then

            With DG
                For I1 = 0 To 17
                    ' Headers come from Caption2_List in field order. When Users_Check(11) is
                    ' false, columns 5 to 9 are then relabelled to match the swapped data loaded
                    ' below.
                    .Columns(I1).HeaderText = Caption2_List.Items(I1)
                Next
                If Not Users_Check(11) Then

                    .Columns(5).HeaderText = Caption2_List.Items(6)
                    .Columns(6).HeaderText = Caption2_List.Items(7)
                    .Columns(7).HeaderText = Caption2_List.Items(5)
                    .Columns(8).HeaderText = Caption2_List.Items(9)
                    .Columns(9).HeaderText = Caption2_List.Items(8)
                End If

                ' Removing row 0 RowCount times empties the grid, because the loop bound is fixed
                ' when the loop starts.
                For I1 = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next

                ' DG_Size runs after the grid is emptied, so widths and hidden columns are set
                ' before rows arrive.
                DG_Size()
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " And [TypeE] = '' Order By [Num]", "Stock_G", DS)
                For I2 = 1 To DS.Tables("Stock_G").Rows.Count
                    .RowCount += 1
                    Da1 += 1
                    ' The row header shows a line number counted from 1.
                    .Rows(Da1).HeaderCell.Value = (Da1 + 1).ToString
                    .Item(0, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Stock").ToString
                    .Item(1, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("SGroup").ToString
                    .Item(2, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Code").ToString
                    .Item(3, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Name").ToString
                    .Item(4, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("BarCode").ToString
                    ' Mode 11 layout is 5 Serial, 6 Mensure, 7 Color, 8 Qty and 9 Type. The other
                    ' layout is 5 Mensure, 6 Color, 7 Serial, 8 Type and 9 Qty.
                    If Users_Check(11) Then
                        .Item(5, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Serial").ToString
                        .Item(6, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Mensure").ToString
                        .Item(7, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Color").ToString
                        .Item(8, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Qty").ToString
                        .Item(9, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Type").ToString

                    Else
                        .Item(5, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Mensure").ToString
                        .Item(6, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Color").ToString
                        .Item(7, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Serial").ToString
                        .Item(8, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Type").ToString
                        .Item(9, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Qty").ToString

                    End If
                    .Item(10, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Discount").ToString
                    .Item(11, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("VAT").ToString
                    .Item(12, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("UPrice").ToString
                    .Item(13, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Total").ToString
                    .Item(14, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("TVAT").ToString
                    .Item(15, Da1).Value = DS.Tables("Stock_G").Rows(Da1).Item("Note").ToString
                    ' CDate parses the stored text and Format writes it back as day/month/year.
                    ' PSetCellValue writes date cells in the same form.
                    .Item(16, Da1).Value = Format(CDate(DS.Tables("Stock_G").Rows(Da1).Item("Date1").ToString), "dd/MM/yyyy")
                    .Item(17, Da1).Value = Format(CDate(DS.Tables("Stock_G").Rows(Da1).Item("Date2").ToString), "dd/MM/yyyy")


                    If Users_Check(11) Then

                        If Users_CheckL(16) Then
                            ' The balance reads the code, stock, measure, color and (in mode 11)
                            ' type from cells just filled above, so it must come after them.
                            .Item(18, Da1).Value = Read_Balance(.Item(2, Da1).Value, .Item(0, Da1).Value, .Item(6, Da1).Value, .Item(7, Da1).Value, .Item(9, Da1).Value, Pay.Text)
                        End If

                    Else
                        If Users_CheckL(16) Then
                            .Item(18, Da1).Value = Read_Balance(.Item(2, Da1).Value, .Item(0, Da1).Value, .Item(5, Da1).Value, .Item(6, Da1).Value, "", Pay.Text)
                        End If

                    End If

                    ' The name in column 19 is looked up from the row's code and the value in
                    ' column 9.
                    .Item(19, Da1).Value = Read_NameE(.Item(2, Da1).Value, .Item(9, Da1).Value)
                    .Item(20, Da1).Value = tKg
                Next
                ' The 50 trailing blank rows give room to type new lines without adding rows
                ' first.
                .RowCount += 50
                DS.Tables("Stock_G").Clear()
            End With

        Else
            With DG2
                For I1 = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                Call Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
                For I2 = 1 To DS.Tables("ACC_E").Rows.Count
                    .RowCount += 1
                    Da1 += 1
                    .Item(0, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("Maden").ToString
                    .Item(1, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("Daen").ToString
                    .Item(2, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("Code").ToString
                    .Item(3, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("Name").ToString
                    .Item(4, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("Note").ToString
                    .Item(5, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("SNumDoc").ToString
                    ' Money and SolM are shown only when the line's Money differs from the form's
                    ' SMoney text; a match leaves both cells blank.
                    If DS.Tables("ACC_E").Rows(Da1).Item("Money").ToString <> SMoney.Text Then
                        .Item(6, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("Money").ToString
                        .Item(7, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("SolM").ToString
                    Else
                        .Item(6, Da1).Value = ""
                        .Item(7, Da1).Value = ""
                    End If
                    .Item(8, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("RMoney").ToString
                    .Item(9, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("NumDoc").ToString
                    .Item(10, Da1).Value = DS.Tables("ACC_E").Rows(Da1).Item("NumInv").ToString
                Next
                .RowCount += 50
                DS.Tables("ACC_E").Clear()
            End With
        End If
    End Sub

End Class
