' Places a floating editor (a combo box, text box or date picker) over the current cell of grid
' DG, writes the edited value back into that cell, and fills grid rows from items chosen in a
' picker dialog. Activation_Item sizes and shows one editor, raises bDoNotEdit and records LastRow
' and LastCol. PSetCellValue then reads whichever editor is visible, stores the value, hides the
' editor and lowers bDoNotEdit, so the two are called as a pair. Numeric columns are stored
' directly and may be checked against a minimum price from Stock_A. Other columns go through
' Check_Wafa, which calls Activation_FrmAL6 when a search does not resolve to a single item. All
' three routines share the DataSet DS and use one of two column layouts, chosen by
' Users_Check(11).
Partial Public Class FrmSNE5
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits the visible editor's value to cell (Col, Row). Only the first visible editor is
    ''' read, in the order Text1, TDate, ACombo1. If no editor is visible, only bDoNotEdit is reset.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        ' With Resume Next, any failing statement is skipped and execution continues, including an
        ' error raised inside Check_Wafa or a failed lookup. The editor is therefore still hidden
        ' and bDoNotEdit still reset.
        On Error Resume Next
        With DG
            If Text1.Visible Then
                ' Not binds tighter than And, and And binds tighter than Or. With Users_Check(11),
                ' this accepts column 8 or columns 10 to 14, and columns 7 and 9 fall through to
                ' Check_Wafa. Example: Col = 12 gives False Or (True And True And True) = True.
                If (Col = 8 Or Not Col = 7 And Col >= 10 And Col <= 14) And Users_Check(11) Then
                    ' Val keeps only the leading number, so "12.5kg" stores 12.5 and empty text
                    ' stores 0. Sum_Qty then recalculates the row from the new value.
                    .Item(Col, Row).Value = Val(Text1.Text) : Sum_Qty(Col, Row)
                    ' The minimum-price check runs only when Users_Check(18) is on,
                    ' Users_CheckL(0) is off and the edited column is 10, 12 or 13. It compares
                    ' column 12 with a floor taken from the item's Stock_A record, found by the
                    ' code in column 2.
                    If Users_Check(18) And (Col = 10 Or Col = 12 Or Col = 13) And Not Users_CheckL(0) Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' The floor depends on which of the item's two types is in column 9:
                            ' Type1 uses Sale01 and Type2 uses Sale11. A type matching neither is
                            ' not checked. Example: Sale01 = 5 and column 12 = 4 shows the warning
                            ' and resets column 12 to 5.
                            If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                ' Sum_Qty runs again after the price is raised, so the row's
                                ' totals follow the floor price rather than the rejected one.
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString : Sum_Qty(Col, Row)
                            ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString : Sum_Qty(Col, Row)
                            End If
                        End If
                        ' DataSet.Clear empties the rows of every table in the shared DS, so this
                        ' item's record is not seen by the next lookup.
                        DS.Clear()
                    End If
                ElseIf (Col >= 7 And Col <= 14) And Not Users_Check(11) Then
                    .Item(Col, Row).Value = Val(Text1.Text) : Sum_Qty(Col, Row)
                    If Users_Check(18) And (Col = 10 Or Col = 12 Or Col = 13) And Not Users_CheckL(0) Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' In this layout column 9 holds a computed product, not a type. The
                            ' floor is therefore chosen by the item's DefType text converted to
                            ' Boolean: True uses Sale01 and False uses Sale11.
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString And Val(DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale01").ToString : Sum_Qty(Col, Row)
                            ElseIf Not CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) And Val(DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Sale11").ToString : Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                Else
                    ' Columns not stored as numbers are passed as raw text to Check_Wafa. It
                    ' validates or looks up the text and may fill the whole row.
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf TDate.Visible Then
                ' The date is stored as dd/MM/yyyy text, the same format Check_Wafa writes into
                ' columns 16 and 17.
                .Item(Col, Row).Value = Format(TDate.Value, "dd/MM/yyyy")
                TDate.Visible = False
            ElseIf ACombo1.Visible Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' Lowered last, after the editor is hidden, ending the edit that Activation_Item began
            ' by raising it.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' A selects the editor: 1 is the combo box, 2 the text box and 3 the date picker. Any other
    ''' value only raises bDoNotEdit and records the cell.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        ' Raised before the editor appears. PSetCellValue lowers it again when the value is
        ' committed.
        bDoNotEdit = True
        ' The edited cell is kept in LastRow and LastCol because focus moves to the editor and the
        ' grid's current cell may change.
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With Me.DG.CurrentCell
                ' GetCellDisplayRectangle is relative to the grid, so adding DG.Left and DG.Top
                ' shifts it into the coordinates of the grid's container. A cell that is not
                ' displayed yields an empty rectangle, which places the editor at the grid's
                ' top-left corner.
                Dim ColRect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' MaxLength depends on the column and the layout. A column not listed here, such
                ' as column 9 without Users_Check(11), keeps the length set by the previous
                ' activation.
                If (LastCol = 0 Or LastCol = 1) Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 5 And Users_Check(11) Then
                    ACombo1.MaxLength = 30
                ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) Then
                    ACombo1.MaxLength = 50
                ElseIf (LastCol = 5 Or LastCol = 6) And Not Users_Check(11) Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 9 And Users_Check(11) Then
                    ACombo1.MaxLength = 10
                End If
                ' The editor takes the full cell size and the cell's colours so it covers the cell
                ' it replaces.
                ACombo1.Size = DG.CurrentCell.Size
                ACombo1.Left = ColRect.Left + DG.Left
                ACombo1.Top = ColRect.Top + DG.Top
                ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                ACombo1.Visible = True : ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With Me.DG.CurrentCell
                Dim ColRect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Text box limits are 20 for column 2, 50 for columns 3 and 15, 30 for column 4,
                ' and 12 for every other column, including the numeric ones.
                If LastCol = 2 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 4 Then
                    Text1.MaxLength = 30
                Else
                    Text1.MaxLength = 12
                End If
                Text1.Size = DG.CurrentCell.Size
                Text1.Left = ColRect.Left + DG.Left
                Text1.Top = ColRect.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True : Text1.Focus()
            End With
        ElseIf A = 3 Then
            With Me.DG.CurrentCell
                Dim ColRect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' The date picker is placed the same way as the other editors but has no length
                ' setting.
                TDate.Size = DG.CurrentCell.Size
                TDate.Left = ColRect.Left + DG.Left
                TDate.Top = ColRect.Top + DG.Top
                TDate.BackColor = DG.CurrentCell.Style.BackColor
                TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                TDate.Visible = True : TDate.Focus()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Opens the item picker and writes the chosen items into consecutive grid rows, starting at
    ''' the current row. The Row argument is replaced by the current row index once a choice is
    ''' made. Nothing happens unless Users_CheckL(11) is set.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) Then
            Dim FrmLoadL6 As New FrmALE6
            ' The search values go into form-level fields rather than dialog parameters, and they
            ' are assigned before the dialog opens.
            tCode = ttCode : tName = ttName : tGroup = ttGroup
            ' i is a form-level variable. It holds the dialog result first and is then reused as
            ' the loop counter.
            i = FrmLoadL6.ShowDialog(Me)
            ' Yes loads every Stock_A item marked SSelect = 'X', in code order. OK loads the rows
            ' selected in the dialog's own grid.
            If i = Windows.Forms.DialogResult.Yes Then
                Row = DG.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                ' Each item fills the current row; after every item except the last, a new row is
                ' inserted below and made current. Example: starting on row 4 with three items,
                ' row 4 is filled, row 5 is inserted and filled, then row 6, and nothing is
                ' inserted after row 6.
                For i = 1 To DS.Tables("Stock_A").Rows.Count
                    ' An existing column 0 value is kept. Users_Stock is used only when the cell
                    ' is empty.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NameA").ToString
                    ' With Users_Check(11), DefType chooses the type for column 9 and its serial
                    ' for column 4. Columns 6 to 8 then hold Mensure, Color and a quantity that
                    ' defaults to 1 when zero.
                    If Users_Check(11) Then
                        If DS.Tables("Stock_A").Rows(i - 1).Item("DefType").ToString Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Color").ToString
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NH").ToString
                        ' A non-zero Users_ACC_T_VAT overrides each item's own VAT.
                        If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("VAT").ToString
                        ' The unit price depends on the type just written to column 9, so it must
                        ' be computed after that column is set.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(i - 1).Item("DefType").ToString Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NumType").ToString
                        ' Example: column 7 = 3 and NumType = 12 give 36, rounded to Users_Digits
                        ' decimal places.
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("VAT").ToString
                        ' The price always uses Type1 in this layout, because column 9 holds the
                        ' product rather than a type.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(i - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        ' Read_Balance receives an empty type in this layout.
                        If Users_CheckL(16) Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(i - 1).Item("NameE").ToString
                    ' Read_KG is given the loaded table's row index, i - 1, together with column
                    ' 9.
                    DG.Item(20, Row).Value = Read_KG(DS, i - 1, DG.Item(9, Row).Value)
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    ' Moving CurrentCell to the inserted row keeps the same column index, so
                    ' Sum_Qty on the next item uses the same column.
                    If i < DS.Tables("Stock_A").Rows.Count Then Row += 1 : DG.Rows.Insert(Row) : DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    ' DoEvents lets the grid repaint between rows during a long load, and it also
                    ' lets other queued UI events run in the middle of the loop.
                    My.Application.DoEvents()
                Next : DS.Clear()
            ElseIf i = Windows.Forms.DialogResult.OK Then
                ' i restarts at 0 so it can count the dialog rows processed.
                i = 0
                Row = DG.CurrentRow.Index
                For Each row2 As DataGridViewRow In FrmLoadL6.DG.SelectedRows
                    ' Each selected dialog row is read from Stock_A by the Number in its first
                    ' column, so there is one query per item.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & FrmLoadL6.DG.Item(0, row2.Index).Value, "Stock_A", DS)
                    ' i counts every selected row, found or not. A new row is inserted only after
                    ' a found item whose count is below the selection size.
                    i += 1
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) Then
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                        Else
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                            DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                        DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                        Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                        If i < FrmLoadL6.DG.SelectedRows.Count Then Row += 1 : DG.Rows.Insert(Row) : DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        My.Application.DoEvents()
                    End If : DS.Clear()
                Next
            End If
            ' The dialog is disposed only here, after its grid's selected rows have been read.
            FrmLoadL6.Dispose()
        End If
    End Sub

End Class
