' Fits the form and its controls to the main window and fills the grid DG with the Stock_G lines
' for the record NumRec. Get_Fields fills Field_List, Caption1_List, Caption2_List and Width_List.
' DG_Size reads Width_List for column widths, and Ref reads Caption2_List for headers.
' Users_Check(11) selects one of two layouts for grid columns 4 to 8. Ref, DG_Size and the value
' writers in Ref use the same column order for the chosen layout. Ref calls DG_Size itself, so
' widths and hidden columns are reapplied on every refresh.
Partial Public Class FrmSNA42
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves the form to 20,20 and stretches it to the main window less 40 pixels each way. It then
    ''' shifts or widens controls by the growth so the layout keeps its shape. Every statement runs
    ''' under On Error Resume Next, so a failing line is skipped and the rest still run.
    ''' </summary>
    Sub Auto_Size()
        On Error Resume Next

        Dim H As Integer, W As Integer

        ' Reloads the field, caption and width lists first; the sizing below does not read them.
        Call Get_Fields()
        Me.Top = 20
        Me.Left = 20

        ' The old size is kept so the growth can be measured after the resize.
        W = Me.Width
        H = Me.Height
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40

        '-------------------------
        H = Me.Height - H
        ' H and W now hold the growth, not the size: a form that goes from 900 to 1260 wide gives
        ' W = 360.
        W = Me.Width - W
        '-------------------------
        GroupBox2.Width = GroupBox2.Width + W
        GroupBox3.Width = GroupBox3.Width + W

        ' The lower group box moves down by the full height growth so it stays below the enlarged
        ' grid.
        GroupBox3.Top = GroupBox3.Top + H
        '-------------------------
        Label3.Left = Label3.Left + W
        ' These header controls move right by the whole W, keeping their distance from the right
        ' edge.
        NumInv.Left = NumInv.Left + W
        Label2.Left = Label2.Left + W
        NumOrder.Left = NumOrder.Left + W
        '-------------------------------------
        Label5.Left = Label5.Left + (W / 3) * 2
        SName.Left = SName.Left + (W / 3) * 2
        Label4.Left = Label4.Left + (W / 3) * 2
        Customer.Left = Customer.Left + (W / 3) * 2
        '------------------------------------
        Label6.Left = Label6.Left + W / 3
        SDate.Left = SDate.Left + W / 3
        Label1.Left = Label1.Left + W / 3
        SalesMan.Left = SalesMan.Left + W / 3
        '------------------------------------
        DG.Width = DG.Width + W

        ' The grid takes all of the extra height, so the controls placed below it move down by H.
        DG.Height = DG.Height + H
        CmdRef.Top = CmdRef.Top + H

        CmdFields.Top = CmdFields.Top + H
        CmdXls.Top = CmdXls.Top + H
        CmdXls1.Top = CmdXls1.Top + H
        CmdQty.Top = CmdQty.Top + H
        CmdFind.Top = CmdFind.Top + H
        CmdDel.Top = CmdDel.Top + H
        CmdPast.Top = CmdPast.Top + H
        CmdCut.Top = CmdCut.Top + H
        CmdCopy.Top = CmdCopy.Top + H
        CmdInsert.Top = CmdInsert.Top + H
        '------------------------------
        CmdRef.Left = CmdRef.Left + W

        ' The button strip moves right by W as well as down by H, keeping its offset from the
        ' right and bottom edges.
        CmdXls.Left = CmdXls.Left + W
        CmdXls1.Left = CmdXls1.Left + W
        CmdQty.Left = CmdQty.Left + W
        CmdFind.Left = CmdFind.Left + W
        CmdDel.Left = CmdDel.Left + W
        CmdPast.Left = CmdPast.Left + W
        CmdCut.Left = CmdCut.Left + W
        CmdCopy.Left = CmdCopy.Left + W
        CmdInsert.Left = CmdInsert.Left + W

        CmdFields.Left = CmdFields.Left + W
        '------------------------------
        SumNum.Top = SumNum.Top + H
        ' The totals move down only and keep their left position.
        SumLines.Top = SumLines.Top + H
        SumKg.Top = SumKg.Top + H
        '-------------------------------
        Label19.Left = Label19.Left + W

        ' The note box only widens, while Label19 beside it moves right by W.
        Note.Width = Note.Width + W
        '-------------------------------
        CmdPrint.Top = CmdPrint.Top + H
        CmdNew.Top = CmdNew.Top + H
        CmdSave.Top = CmdSave.Top + H
        CmdExit.Top = CmdExit.Top + H
        '-------------------------------------
        CmdPrint.Left = CmdPrint.Left + W
        CmdSave.Left = CmdSave.Left + W
        CmdNew.Left = CmdNew.Left + W
    End Sub
    ''' <summary>
    ''' Passes the grid and Width_List to CCel_Size, then reorders some widths and hides columns
    ''' according to Users_Check flags. In the second layout, columns 4 to 8 take list widths 5, 6,
    ''' 4, 8 and 7, the same permutation Ref uses for their headers.
    ''' </summary>
    Sub DG_Size()
        On Error Resume Next

        Call CCel_Size(DG, Width_List)

        ' With flag 11 set, columns 4 to 8 hold Serial, Mensure, Color, Qty and Type in that
        ' order, and the widths from CCel_Size are kept. Flags 7, 25 and 26 hide the Serial,
        ' Mensure and Color columns.
        If Users_Check(11) = True Then
            If Users_Check(7) = False Then
                DG.Columns(4).Visible = False
            End If
            If Users_Check(25) = False Then
                DG.Columns(5).Visible = False
            End If
            If Users_Check(26) = False Then
                DG.Columns(6).Visible = False
            End If
        Else
            ' The second layout puts Mensure, Color, Serial, Type and Qty in columns 4 to 8, so
            ' widths come from list positions 5, 6, 4, 8 and 7.
            DG.Columns(4).Width = Width_List.Items(5)
            DG.Columns(5).Width = Width_List.Items(6)
            DG.Columns(6).Width = Width_List.Items(4)
            DG.Columns(7).Width = Width_List.Items(8)
            DG.Columns(8).Width = Width_List.Items(7)

            ' Flags 25 and 26 still hide Mensure and Color, which in this layout sit in columns 4
            ' and 5; no flag hides Serial here.
            If Users_Check(25) = False Then
                DG.Columns(4).Visible = False
            End If
            If Users_Check(26) = False Then
                DG.Columns(5).Visible = False
            End If
        End If
        ' Flags 8, 16 and 6 hide BarCode, Note and both date columns in either layout.
        If Users_Check(8) = False Then
            DG.Columns(3).Visible = False
        End If
        If Users_Check(16) = False Then
            DG.Columns(9).Visible = False
        End If
        If Users_Check(6) = False Then
            DG.Columns(10).Visible = False
        End If
        If Users_Check(6) = False Then
            DG.Columns(11).Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Empties the four parallel lists and refills them through Read_Records, so repeated calls
    ''' start from empty lists.
    ''' </summary>
    Sub Get_Fields()
        On Error Resume Next

        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Dim SQL As String = ""

        Call Read_Records(SQL, Field_List, Caption1_List, Caption2_List, Width_List, 37)

    End Sub
    ''' <summary>
    ''' Rebuilds the grid for record NumRec. It resets headers, removes all rows and reapplies
    ''' column sizing. It then writes the Stock_G lines in [Num] order and appends 50 blank rows.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next

        Dim i As Integer
        Dim j As Integer, t As Integer
        Dim n As Integer = -1

        With DG

            ' Headers 0 to 11 come straight from Caption2_List; columns 12 to 14 keep their
            ' existing headers.
            For i = 0 To 11
                .Columns(i).HeaderText = Caption2_List.Items(i)
            Next

            ' Without flag 11, the five middle headers are permuted the same way as the widths in
            ' DG_Size and the values written below.
            If Users_Check(11) = False Then
                .Columns(4).HeaderText = Caption2_List.Items(5)
                .Columns(5).HeaderText = Caption2_List.Items(6)

                .Columns(6).HeaderText = Caption2_List.Items(4)
                .Columns(7).HeaderText = Caption2_List.Items(8)
                .Columns(8).HeaderText = Caption2_List.Items(7)

            End If


            ' The For limit is evaluated once, so removing index 0 RowCount times empties the grid
            ' even though RowCount shrinks inside the loop.
            For j = 0 To .RowCount - 1
                .Rows.RemoveAt(0)

            Next

            ' Sizing runs after the clear and before refilling, so widths and hidden columns match
            ' the current flags.
            Call DG_Size()

            ' NumRec is concatenated into the SQL unquoted, so it must be numeric text for the
            ' query to parse.
            Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Num]", "Stock_G", DS)

            For t = 0 To DS.Tables("Stock_G").Rows.Count - 1

                ' Rows are appended one at a time. n tracks the grid row being filled and starts
                ' at -1, so the first row is row 0 and its header shows 1.
                .RowCount += 1
                n += 1
                .Rows(n).HeaderCell.Value = (n + 1).ToString

                .Item(0, n).Value = DS.Tables("Stock_G").Rows(t).Item("SGroup").ToString()
                .Item(1, n).Value = DS.Tables("Stock_G").Rows(t).Item("Code").ToString()
                .Item(2, n).Value = DS.Tables("Stock_G").Rows(t).Item("Name").ToString()
                .Item(3, n).Value = DS.Tables("Stock_G").Rows(t).Item("BarCode").ToString()

                If Users_Check(11) = True Then
                    .Item(4, n).Value = DS.Tables("Stock_G").Rows(t).Item("Serial").ToString()
                    .Item(5, n).Value = DS.Tables("Stock_G").Rows(t).Item("Mensure").ToString()
                    .Item(6, n).Value = DS.Tables("Stock_G").Rows(t).Item("Color").ToString()
                    .Item(7, n).Value = DS.Tables("Stock_G").Rows(t).Item("Qty").ToString()
                    .Item(8, n).Value = DS.Tables("Stock_G").Rows(t).Item("Type").ToString()

                Else
                    .Item(4, n).Value = DS.Tables("Stock_G").Rows(t).Item("Mensure").ToString()
                    .Item(5, n).Value = DS.Tables("Stock_G").Rows(t).Item("Color").ToString()
                    .Item(6, n).Value = DS.Tables("Stock_G").Rows(t).Item("Serial").ToString()
                    .Item(7, n).Value = DS.Tables("Stock_G").Rows(t).Item("Type").ToString()
                    .Item(8, n).Value = DS.Tables("Stock_G").Rows(t).Item("Qty").ToString()

                End If

                .Item(9, n).Value = DS.Tables("Stock_G").Rows(t).Item("Note").ToString()
                ' Dates are shown as yyyy/MM/dd. If CDate cannot convert a stored value, On Error
                ' Resume Next skips the assignment and the cell stays empty.
                .Item(10, n).Value = Format(CDate(DS.Tables("Stock_G").Rows(t).Item("Date1").ToString()), "yyyy/MM/dd")
                .Item(11, n).Value = Format(CDate(DS.Tables("Stock_G").Rows(t).Item("Date2").ToString()), "yyyy/MM/dd")
                .Item(12, n).Value = DS.Tables("Stock_G").Rows(t).Item("UPrice").ToString()
                .Item(13, n).Value = DS.Tables("Stock_G").Rows(t).Item("Total").ToString()


                ' Read_NameE receives the code and column 8, which holds Type with flag 11 and Qty
                ' without it; column 14 is then set from tKg.
                Call Read_NameE(.Item(1, n).Value, .Item(8, n).Value)
                .Item(14, n).Value = tKg
                t += 1
            Next
            ' Fifty empty rows are added after the data.
            .RowCount += 50

            ' Empties the Stock_G table of the shared DataSet DS once its rows are in the grid.
            DS.Tables("Stock_G").Clear()

        End With
    End Sub

End Class
