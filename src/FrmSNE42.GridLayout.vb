' Lays out the form and loads the current document's item lines into DG. Auto_Size reads the field
' definitions through Get_Fields, stretches the form to the main window, and shifts or widens each
' control by the size change. Ref sets column headers, empties the grid, applies DG_Size's widths
' and visibility, then fills rows from the Stock_G records for NumRec. Ref and DG_Size depend on
' the lists Get_Fields fills and on Users_Check(11), which swaps the order of columns 4 to 8.
Imports System.Data.SqlClient
Partial Public Class FrmSNE42
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------
    '---------------------------------------------------
    Private Sub Auto_Size()
        ' Errors are skipped, so a failing statement leaves that control where it was and the rest
        ' of the layout still runs.
        On Error Resume Next
        Dim Hi, Wi As Integer
        Get_Fields()
        Me.Top = 20
        Me.Left = 20

        ' The old size is captured before resizing, so Hi and Wi become the growth in each
        ' direction.
        Wi = Me.Width
        Hi = Me.Height

        ' The target size is the main toolbar's width and the main form's height, each minus 40.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        Hi = Me.Height - Hi
        Wi = Me.Width - Wi

        GroupBox2.Width = GroupBox2.Width + Wi
        GroupBox3.Width = GroupBox3.Width + Wi
        GroupBox3.Top = GroupBox3.Top + Hi

        Label5.Left = Label5.Left + Wi
        Pay.Left = Pay.Left + Wi
        SP.Left = SP.Left + Wi
        Audit.Left = Audit.Left + Wi

        ' The top-row fields share the extra width: the second pair moves by two thirds and the
        ' first by one third. For example, with Wi = 300, Label6 moves 200 and Label1 moves 100. A
        ' fractional result is rounded when assigned to Left.
        Label6.Left = Label6.Left + Wi / 3 * 2
        SDate.Left = SDate.Left + Wi / 3 * 2
        Label7.Left = Label7.Left + Wi / 3 * 2
        SalesMan.Left = SalesMan.Left + Wi / 3 * 2
        Label1.Left = Label1.Left + Wi / 3
        SName.Left = SName.Left + Wi / 3
        Label4.Left = Label4.Left + Wi / 3
        Customer.Left = Customer.Left + Wi / 3

        ' The grid takes all the extra width and height, so the buttons below it move down by Hi
        ' and right by Wi.
        DG.Width = DG.Width + Wi
        DG.Height = DG.Height + Hi

        CmdRef.Top = CmdRef.Top + Hi
        CmdFields.Top = CmdFields.Top + Hi
        CmdXls.Top = CmdXls.Top + Hi
        CmdXls1.Top = CmdXls1.Top + Hi
        CmdQty.Top = CmdQty.Top + Hi
        CmdFind.Top = CmdFind.Top + Hi
        CmdDel.Top = CmdDel.Top + Hi
        CmdPast.Top = CmdPast.Top + Hi
        CmdCut.Top = CmdCut.Top + Hi
        CmdCopy.Top = CmdCopy.Top + Hi
        CmdInsert.Top = CmdInsert.Top + Hi

        CmdRef.Left = CmdRef.Left + Wi
        CmdXls.Left = CmdXls.Left + Wi
        CmdXls1.Left = CmdXls1.Left + Wi
        CmdQty.Left = CmdQty.Left + Wi
        CmdFind.Left = CmdFind.Left + Wi
        CmdDel.Left = CmdDel.Left + Wi
        CmdPast.Left = CmdPast.Left + Wi
        CmdCut.Left = CmdCut.Left + Wi
        CmdCopy.Left = CmdCopy.Left + Wi
        CmdInsert.Left = CmdInsert.Left + Wi
        CmdFields.Left = CmdFields.Left + Wi

        SumNum.Top = SumNum.Top + Hi
        SumLines.Top = SumLines.Top + Hi
        SumKg.Top = SumKg.Top + Hi
        Note.Width = Note.Width + Wi

        ' CmdExit moves down but keeps its left position, unlike the other three buttons.
        CmdPrint.Top = CmdPrint.Top + Hi
        CmdNew.Top = CmdNew.Top + Hi
        CmdSave.Top = CmdSave.Top + Hi
        CmdExit.Top = CmdExit.Top + Hi

        CmdPrint.Left = CmdPrint.Left + Wi
        CmdSave.Left = CmdSave.Left + Wi
        CmdNew.Left = CmdNew.Left + Wi
    End Sub
    '-------------------------------------------------------
    Private Sub DG_Size()
        On Error Resume Next
        With DG
            ' CCel_Size first applies the widths in Width_List. The branches below then hide
            ' columns or override widths.
            CCel_Size(DG, Width_List)
            ' In this layout, columns 4, 5 and 6 show only when flags 7, 25 and 26 are set.
            If Users_Check(11) = True Then
                If Users_Check(7) = False Then .Columns(4).Visible = False
                If Users_Check(25) = False Then .Columns(5).Visible = False
                If Users_Check(26) = False Then .Columns(6).Visible = False
            Else
                ' Otherwise, columns 4 to 8 take the widths of the fields Ref puts there. Width
                ' entries 5, 6, 4, 8 and 7 go to columns 4 to 8 in turn.
                .Columns(4).Width = Width_List.Items(5)
                .Columns(5).Width = Width_List.Items(6)
                .Columns(6).Width = Width_List.Items(4)
                .Columns(7).Width = Width_List.Items(8)
                .Columns(8).Width = Width_List.Items(7)
                If Users_Check(25) = False Then .Columns(4).Visible = False
                If Users_Check(26) = False Then .Columns(5).Visible = False
            End If

            ' The barcode column 3, the note column 9 and both date columns are hidden by flags 8,
            ' 16 and 6.
            If Users_Check(8) = False Then .Columns(3).Visible = False
            If Users_Check(16) = False Then .Columns(9).Visible = False
            If Users_Check(6) = False Then .Columns(10).Visible = False
            If Users_Check(6) = False Then .Columns(11).Visible = False

        End With
    End Sub
    '-------------------------------------------------
    Private Sub Get_Fields()
        On Error Resume Next
        ' Clearing first keeps a repeated call from appending to lists that Ref and DG_Size index
        ' by position.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        Read_Records("", Field_List, Caption1_List, Caption2_List, Width_List, 137)
    End Sub
    '-----------------------------------------------------
    Private Sub Ref()
        On Error Resume Next

        Dim i As Integer
        Dim k As Integer
        Dim Rn As Integer = -1

        With DG
            ' Only headers 0 to 11 come from Caption2_List; columns 12 to 14 keep the headers they
            ' already have.
            For i = 0 To 11
                .Columns(i).HeaderText = Caption2_List.Items(i)
            Next

            ' Without Users_Check(11), the headers for columns 4 to 8 are reordered to match the
            ' swapped data filled below.
            If Users_Check(11) = False Then
                .Columns(4).HeaderText = Caption2_List.Items(5)
                .Columns(5).HeaderText = Caption2_List.Items(6)
                .Columns(6).HeaderText = Caption2_List.Items(4)
                .Columns(7).HeaderText = Caption2_List.Items(8)
                .Columns(8).HeaderText = Caption2_List.Items(7)
            End If

            ' Removing row 0 RowCount times empties the grid, since the loop bound is fixed when
            ' the loop starts.
            For k = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next

            DG_Size()
            ' Lines are read for the current document NumRec in Num order.
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Num]", "Stock_G", DS)
            For k = 0 To DS.Tables("Stock_G").Rows.Count - 1
                ' The grid grows one row at a time. Rn tracks the grid row separately from the
                ' dataset index k, and the row header shows a 1-based line number.
                .RowCount = .RowCount + 1
                Rn = Rn + 1
                .Rows(Rn).HeaderCell.Value = (Rn + 1).ToString

                .Item(0, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("SGroup").ToString
                .Item(1, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Code").ToString
                .Item(2, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Name").ToString
                .Item(3, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("BarCode").ToString
                If Users_Check(11) = True Then
                    .Item(4, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Serial").ToString
                    .Item(5, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Mensure").ToString
                    .Item(6, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Color").ToString
                    .Item(7, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Qty").ToString
                    .Item(8, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Type").ToString
                Else
                    .Item(4, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Mensure").ToString
                    .Item(5, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Color").ToString
                    .Item(6, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Serial").ToString
                    .Item(7, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Type").ToString
                    .Item(8, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Qty").ToString
                End If
                .Item(9, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Note").ToString
                ' Dates are parsed from their text form and redisplayed as dd/MM/yyyy.
                .Item(10, Rn).Value = Format(CDate(DS.Tables("Stock_G").Rows(k).Item("Date1").ToString), "dd/MM/yyyy")
                .Item(11, Rn).Value = Format(CDate(DS.Tables("Stock_G").Rows(k).Item("Date2").ToString), "dd/MM/yyyy")
                .Item(12, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("UPrice").ToString
                .Item(13, Rn).Value = DS.Tables("Stock_G").Rows(k).Item("Total").ToString
                ' Read_NameE receives the code and the column 8 value, and column 14 takes the tKg
                ' it leaves behind.
                Read_NameE(.Item(1, Rn).Value, .Item(8, Rn).Value)
                .Item(14, Rn).Value = tKg
                k += 1
            Next
            ' Fifty blank rows follow the loaded lines for new entries. The dataset table is then
            ' cleared so the next load starts empty.
            .RowCount = .RowCount + 50
            DS.Tables("Stock_G").Clear()

        End With
    End Sub
    '--------------------------------------------------------------------
End Class
