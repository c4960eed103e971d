' Lays out and fills the grid DG on this form. Auto_Size first reloads the field lists through
' Get_Fields, then stretches the form to the main window and shifts or widens each control by the
' change in size. DG_Size and Ref then read those lists by position for column widths and header
' captions. Ref empties DG, reloads the Stock_G lines whose Number equals NumRec and writes them
' into columns 0 to 16, with a different order for columns 5 to 9 depending on Users_Check(11).
' Every routine runs under On Error Resume Next, so a failing line is skipped and the routine
' carries on.
Imports ADODB

Partial Public Class FrmSNA41
    Inherits System.Windows.Forms.Form

#Region " Rutinas "

#Region " Auto Size "
    Private Sub Auto_Size()
        On Error Resume Next
        ' The lists are reloaded before any resizing, so DG_Size and Ref later read widths and
        ' captions that match the current field setup.
        Get_Fields()

        Top = 20
        Left = 20

        Dim HHeight As Integer
        Dim HWidth As Integer
        HWidth = Width
        HHeight = Height
        Width = FrmMain.ToolStrip1.Width - 40
        Height = FrmMain.Height - 40
        ' HWidth and HHeight first hold the old size and then the change; for a form 800 wide and
        ' a tool strip 1240 wide, Width becomes 1200 and HWidth becomes 400.
        HHeight = Height - HHeight
        HWidth = Width - HWidth

        ' Controls that span the form grow by the change, controls along the bottom move down by
        ' HHeight, and controls tied to the far side move by HWidth, so gaps to the new edges stay
        ' as designed.
        GroupBox2.Width = GroupBox2.Width + HWidth
        GroupBox3.Width = GroupBox3.Width + HWidth
        GroupBox3.Top = GroupBox3.Top + HHeight
        Label3.Left = Label3.Left + HWidth
        NumInv.Left = NumInv.Left + HWidth
        DG.Width = DG.Width + HWidth
        DG.Height = DG.Height + HHeight

        CmdRef.Top = CmdRef.Top + HHeight
        CmdFields.Top = CmdFields.Top + HHeight
        CmdXls.Top = CmdXls.Top + HHeight
        CmdXls1.Top = CmdXls1.Top + HHeight
        CmdQty.Top = CmdQty.Top + HHeight
        CmdFind.Top = CmdFind.Top + HHeight
        CmdDel.Top = CmdDel.Top + HHeight
        CmdPast.Top = CmdPast.Top + HHeight
        CmdCut.Top = CmdCut.Top + HHeight
        CmdCopy.Top = CmdCopy.Top + HHeight
        CmdInsert.Top = CmdInsert.Top + HHeight

        CmdRef.Left = CmdRef.Left + HWidth
        CmdXls.Left = CmdXls.Left + HWidth
        CmdXls1.Left = CmdXls1.Left + HWidth
        CmdQty.Left = CmdQty.Left + HWidth
        CmdFind.Left = CmdFind.Left + HWidth
        CmdDel.Left = CmdDel.Left + HWidth
        CmdPast.Left = CmdPast.Left + HWidth
        CmdCut.Left = CmdCut.Left + HWidth
        CmdCopy.Left = CmdCopy.Left + HWidth
        CmdInsert.Left = CmdInsert.Left + HWidth
        CmdFields.Left = CmdFields.Left + HWidth

        SumNum.Top = SumNum.Top + HHeight
        SumLines.Top = SumLines.Top + HHeight
        SumKg.Top = SumKg.Top + HHeight
        Label19.Left = Label19.Left + HWidth
        Note.Width = Note.Width + HWidth

        ' The bottom buttons follow the same rule, except that CmdExit only moves down and keeps
        ' its horizontal place.
        CmdPrint.Top = CmdPrint.Top + HHeight
        CmdNew.Top = CmdNew.Top + HHeight
        CmdSave.Top = CmdSave.Top + HHeight
        CmdExit.Top = CmdExit.Top + HHeight

        CmdPrint.Left = CmdPrint.Left + HWidth
        CmdSave.Left = CmdSave.Left + HWidth
        CmdNew.Left = CmdNew.Left + HWidth
    End Sub
#End Region

#Region " DG Size "
    Private Sub DG_Size()
        On Error Resume Next

        Dim I As DataGridView
        I = DG
        ' CCel_Size applies the widths loaded by Get_Fields first, and the branches below then
        ' override or hide single columns according to the Users_Check flags.
        CCel_Size(DG, Width_List)
        If Users_Check(11) = True Then
            If Users_Check(7) = False Then I.Columns(5).Visible = False
            If Users_Check(25) = False Then I.Columns(6).Visible = False
            If Users_Check(26) = False Then I.Columns(7).Visible = False
        Else
            ' With Users_Check(11) off, columns 5 to 9 hold Mensure, Color, Serial, Type and Qty,
            ' so their widths come from list entries 6, 7, 5, 9 and 8, matching the header remap
            ' and cell order in Ref.
            I.Columns(5).Width = Width_List.Items(6) 'Mens
            I.Columns(6).Width = Width_List.Items(7) 'Color
            I.Columns(7).Width = Width_List.Items(5) 'Serail
            I.Columns(8).Width = Width_List.Items(9) 'Type
            I.Columns(9).Width = Width_List.Items(8) 'Qty
            If Users_Check(25) = False Then I.Columns(5).Visible = False
            If Users_Check(26) = False Then I.Columns(6).Visible = False
        End If
        ' Columns 4 and 11 are hidden by their own flags in both layouts.
        If Users_Check(8) = False Then I.Columns(4).Visible = False
        If Users_Check(16) = False Then I.Columns(11).Visible = False

        ' Columns 12 and 13 hold the two dates Ref formats, and both are hidden together by flag
        ' 6.
        If Users_Check(6) = False Then I.Columns(12).Visible = False
        If Users_Check(6) = False Then I.Columns(13).Visible = False
        I = Nothing
    End Sub
#End Region

#Region " Get Fields "
    Private Sub Get_Fields()
        On Error Resume Next

        ' All four lists are cleared before Read_Records refills them for entry 21, so repeated
        ' calls never append duplicates to lists that the other routines index by position.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Dim Str As String = ""
        Read_Records(Str, Field_List, Caption1_List, Caption2_List, Width_List, 21)
    End Sub
#End Region

#Region " Referesh "
    Private Sub Ref()
        On Error Resume Next
        Dim Rw As Integer = -1
        Dim I As Integer
        With DG
            ' Headers 0 to 13 come straight from Caption2_List; with Users_Check(11) off, headers
            ' 5 to 9 are then overwritten in the remapped order that DG_Size also uses.
            For I = 0 To 13
                .Columns(I).HeaderText = Caption2_List.Items(I)
            Next
            If Users_Check(11) = False Then
                .Columns(5).HeaderText = Caption2_List.Items(6) 'Mens
                .Columns(6).HeaderText = Caption2_List.Items(7) 'Color
                .Columns(7).HeaderText = Caption2_List.Items(5) 'Serail
                .Columns(8).HeaderText = Caption2_List.Items(9) 'Type
                .Columns(9).HeaderText = Caption2_List.Items(8) 'Qty
            End If
            ' Removing row 0 once per existing row empties the grid; the loop bound is read once
            ' at the start, so the shrinking RowCount does not cut the loop short.
            For I = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            ' Widths and visibility are applied after clearing and before any data arrives.
            DG_Size()

            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Num]", "Stock_G", DS)
            For I = 0 To DS.Tables("Stock_G").Rows.Count - 1
                ' Each record adds one row and Rw tracks its index, so the row header shows a
                ' 1-based line number.
                .RowCount += 1
                Rw += 1
                .Rows(Rw).HeaderCell.Value = (Rw + 1).ToString
                .Item(0, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Stock").ToString
                .Item(1, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("SGroup").ToString
                .Item(2, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Code").ToString
                .Item(3, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Name").ToString
                .Item(4, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("BarCode").ToString
                ' Flag 11 decides which of columns 5 to 9 hold Serial, Qty and Type; Check_Wafa
                ' writes the same order when a line is edited.
                If Users_Check(11) = True Then
                    .Item(5, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Serial").ToString
                    .Item(6, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Mensure").ToString
                    .Item(7, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Color").ToString
                    .Item(8, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Qty").ToString
                    .Item(9, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Type").ToString
                Else
                    .Item(5, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Mensure").ToString
                    .Item(6, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Color").ToString
                    .Item(7, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Serial").ToString
                    .Item(8, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Type").ToString
                    .Item(9, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Qty").ToString
                End If
                .Item(10, Rw).Value = DS.Tables("Stock_G").Rows(I + 1).Item("Stock").ToString
                .Item(11, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Note").ToString
                ' Both dates are parsed with CDate and shown as yyyy/MM/dd, the same format
                ' PSetCellValue writes from the date picker.
                .Item(12, Rw).Value = Format(CDate(DS.Tables("Stock_G").Rows(I).Item("Date1").ToString), "yyyy/MM/dd")
                .Item(13, Rw).Value = Format(CDate(DS.Tables("Stock_G").Rows(I).Item("Date2").ToString), "yyyy/MM/dd")
                .Item(14, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("UPrice").ToString
                .Item(15, Rw).Value = DS.Tables("Stock_G").Rows(I).Item("Total").ToString

                ' Column 16 takes the value of tKg as it stands right after Read_NameE is called
                ' with the row's code and column 9.
                Read_NameE(.Item(2, Rw).Value, .Item(9, Rw).Value)
                .Item(16, Rw).Value = tKg

                I += 1
            Next
            ' Fifty empty rows after the loaded lines leave room to enter new ones.
            .RowCount += 50
            ' Clearing the Stock_G table leaves DS empty for the next Read_To_DataSet call.
            DS.Tables("Stock_G").Clear()
        End With
    End Sub
#End Region

#End Region

End Class
