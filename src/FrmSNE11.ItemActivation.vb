' Moves values between the grid DG and three floating editors placed over its cells, and fills
' grid rows from stock records picked in a search dialog. Activation_Item places the textbox,
' combo box or date picker on the current cell and sets bDoNotEdit. PSetCellValue later writes
' that editor's value back, checks stock and minimum-price limits, and clears bDoNotEdit. Text and
' combo values that are not plain numbers go to Check_Wafa, which may open Activation_FrmAL6 so
' the user can choose items. Users_Check(11) switches between two column layouts, so one field can
' sit in different columns, and DS is a shared DataSet cleared after each lookup.
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes whichever editor is visible into DG(Col, Row), checking the textbox first, then the
    ''' date picker, then the combo box. Col and Row come from the caller, not from the current
    ''' cell, so they must name the cell the editor was opened on.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        ' Under On Error Resume Next a failure, such as a missing table or an empty cell in a
        ' comparison, skips only that statement. The method still hides the editor and clears
        ' bDoNotEdit.
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' In the Users_Check(11) layout the quantity is in column 8, and columns 8 and
                ' 10–14 are numeric, so they are stored through Val. Column 9 holds the unit type
                ' there and goes through Check_Wafa instead.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) Then
                    ' The stock check runs only for the quantity column, only when
                    ' Users_CheckL(16) is on and Users_CheckL(0) is off. Column 18 holds the
                    ' balance written by Read_Balance.
                    If Users_CheckL(16) And Col = 8 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(18, Row).Value Then
                            MsgBox("The required quantity is more than available in warehouse", MsgBoxStyle.Exclamation, STitle)
                            ' Example: with balance 3 and 5 typed, the message shows and Text1 is
                            ' reset to the cell's current value, say 2. The next line then stores
                            ' 2, and the over-limit entry is dropped.
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    ' Val reads only the leading number and turns non-numeric text into 0, so
                    ' "12abc" is stored as 12 and "abc" as 0.
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                    ' The price floor applies only under Users_Check(18), only for columns 10, 12
                    ' and 13, and only when Users_CheckL(0) is off. It reloads the item by the
                    ' code in column 2, limited by SSP(1).
                    If Users_Check(18) And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Convert.ToString(.Item(2, Row).Value).Replace("'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' The floor depends on the row's unit. If column 9 equals the item's
                            ' Type1 the floor is Sale01; if it equals Type2 the floor is Sale11.
                            ' Example: Sale01 = 10 and column 12 = 8 gives the message, column 12
                            ' becomes 10, and Sum_Qty runs again with the raised price.
                            If DS.Tables("Stock_A").Rows(0)("Type1").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0)("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = (DS.Tables("Stock_A").Rows(0)("Sale01").ToString)
                                Call Sum_Qty(Col, Row)
                            ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = .Item(9, Row).Value And Val(DS.Tables("Stock_A").Rows(0)("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = (DS.Tables("Stock_A").Rows(0)("Sale11").ToString)
                                Call Sum_Qty(Col, Row)
                            End If
                        End If
                        ' Clearing DS leaves no Stock_A rows behind for the next lookup that uses
                        ' the same DataSet.
                        DS.Clear()
                    End If
                ElseIf Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                    If Users_CheckL(16) And Col = 7 And Users_CheckL(0) = False Then
                        If Val(Text1.Text) > .Item(18, Row).Value Then
                            MsgBox("The required quantity is more than available in warehouse", MsgBoxStyle.Exclamation, STitle)
                            Text1.Text = .Item(Col, Row).Value
                        End If
                    End If
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                    If Users_Check(18) And (Col = 10 Or Col = 12 Or Col = 13) And Users_CheckL(0) = False Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Convert.ToString(.Item(2, Row).Value).Replace("'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' With no unit column, the floor follows the item's DefType text
                            ' converted to Boolean: true uses Sale01, false uses Sale11.
                            If DS.Tables("Stock_A").Rows(0)("DefType").ToString And Val(DS.Tables("Stock_A").Rows(0)("Sale01").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = (DS.Tables("Stock_A").Rows(0)("Sale01").ToString)
                                Call Sum_Qty(Col, Row)
                            ElseIf DS.Tables("Stock_A").Rows(0)("DefType").ToString = False And Val(DS.Tables("Stock_A").Rows(0)("Sale11").ToString) > Val(.Item(12, Row).Value) Then
                                MsgBox("Entrance unit price lower than the price allowed", MsgBoxStyle.Exclamation, STitle)
                                .Item(12, Row).Value = (DS.Tables("Stock_A").Rows(0)("Sale11").ToString)
                                Call Sum_Qty(Col, Row)
                            End If
                        End If
                        DS.Clear()
                    End If
                Else
                    ' Columns outside the numeric ranges are text fields, so they go through
                    ' Check_Wafa for lookup and auto-fill instead of Val.
                    Call Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                ' Dates are stored as dd/MM/yyyy text, the same format Check_Wafa writes into
                ' columns 16 and 17.
                .Item(Col, Row).Value = Format(TDate.Value, "dd/MM/yyyy")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                ' Combo values are always resolved by Check_Wafa, which may leave the cell
                ' unchanged when the name is not found.
                Call Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' Clears the flag that Activation_Item set, on every path, including when no editor
            ' was visible.
            bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' Opens an in-place editor on DG's current cell: A = 1 is the combo box, 2 the textbox, 3 the
    ''' date picker. Any other value only records the cell and sets bDoNotEdit. LastRow and LastCol
    ''' capture the cell at this moment.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                ' The display rectangle is relative to DG, so DG.Left and DG.Top are added to
                ' place the editor over the cell in DG's own coordinate space.
                Dim rect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' MaxLength depends on the column and the layout. A column that matches none of
                ' these branches keeps whatever MaxLength the combo had from its last use.
                If LastCol = 0 Or LastCol = 1 Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 5 And Users_Check(11) Then
                    ACombo1.MaxLength = 30
                ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) Then
                    ACombo1.MaxLength = 50
                ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 9 And Users_Check(11) Then
                    ACombo1.MaxLength = 10
                End If
                ACombo1.Size = DG.CurrentCell.Size
                ACombo1.Left = rect.Left + DG.Left
                ACombo1.Top = rect.Top + DG.Top
                ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With DG.CurrentCell
                Dim rect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Textbox limits: the code column 2 allows 20 characters, columns 3 and 15 allow
                ' 50, column 4 allows 30, and every other column 12, which covers the numeric
                ' fields.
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
                Text1.Left = rect.Left + DG.Left
                Text1.Top = rect.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        ElseIf A = 3 Then
            With DG.CurrentCell
                Dim rect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' The date picker gets no length limit, only the cell's size, position and
                ' colours.
                TDate.Size = DG.CurrentCell.Size
                TDate.Left = rect.Left + DG.Left
                TDate.Top = rect.Top + DG.Top
                TDate.BackColor = DG.CurrentCell.Style.BackColor
                TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                TDate.Visible = True
                TDate.Focus()
            End With
        End If
    End Sub
    ''' <summary>
    ''' Opens the item search dialog FrmALE6 and writes the chosen items into DG from the current
    ''' row down, inserting a row for each further item. The three search values go into tCode,
    ''' tName and tGroup before ShowDialog. The Row argument is replaced by DG.CurrentRow.Index, so
    ''' the value passed in is not used.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        ' Does nothing unless Users_CheckL(11) is set. Callers in Check_Wafa then leave the typed
        ' cell unfilled.
        If Users_CheckL(11) = False Then Exit Sub

        Dim F As New FrmALE6
        tCode = ttCode
        tName = ttName
        tGroup = ttGroup
        ' The dialog result is kept in the shared i. Yes fills from all records flagged SSelect =
        ' 'X'; Ok fills from the rows selected in the dialog's own grid; any other result changes
        ' nothing.
        i = F.ShowDialog(Me)
        If i = MsgBoxResult.Yes Then
            Dim J As Integer
            Row = DG.CurrentRow.Index
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
            ' J runs from 1 to Count and rows are read at J - 1. With no flagged records the loop
            ' body never runs.
            For J = 1 To DS.Tables("Stock_A").Rows.Count
                ' Column 0 gets Users_Stock only when it is empty, so a warehouse already chosen
                ' on the row is kept.
                If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("SGroup").ToString
                DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Code").ToString
                DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("NameA").ToString
                If Users_Check(11) Then
                    ' DefType text converted to Boolean picks a pair: true gives Type1 and
                    ' Serial1, false gives Type2 and Serial2. The unit and the serial therefore
                    ' always come from the same pair.
                    If DS.Tables("Stock_A").Rows(J - 1)("DefType").ToString Then
                        DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Type1").ToString
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Serial1").ToString
                    Else
                        DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Type2").ToString
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Serial2").ToString
                    End If
                    DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Mensure").ToString
                    DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Color").ToString
                    ' A quantity already on the row is kept; only an empty or zero quantity
                    ' becomes 1.
                    If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                    DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("NH").ToString
                    ' A non-zero Users_ACC_T_VAT overrides the VAT of every item.
                    If Users_ACC_T_VAT <> 0 Then
                        DG.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("VAT").ToString
                    End If
                    DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then _
                    DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                Else
                    If DS.Tables("Stock_A").Rows(J - 1)("DefType").ToString Then
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Serial1").ToString
                    Else
                        DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Serial2").ToString
                    End If
                    DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Mensure").ToString
                    DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("Color").ToString
                    If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                    DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("NumType").ToString
                    ' Example: quantity 3 and NumType 12 give column 9 = 36, rounded to
                    ' Users_Digits places.
                    DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                    DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        DG.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("VAT").ToString
                    End If
                    ' In this layout the price is always looked up for Type1, and the balance
                    ' below is read with an empty unit.
                    DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(J - 1)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then _
                    DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                End If
                DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(J - 1)("NameE").ToString
                DG.Item(20, Row).Value = Read_KG(DS, J - 1, DG.Item(9, Row).Value)
                Call Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                ' A row is inserted only while more records remain, so the last item leaves no
                ' blank row. CurrentCell moves to the new row in the same column, which the next
                ' Sum_Qty call reads.
                If J < DS.Tables("Stock_A").Rows.Count Then
                    Row = Row + 1
                    DG.Rows.Insert(Row)
                    DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                End If
                ' DoEvents lets the grid repaint between items.
                Application.DoEvents()
            Next
            DS.Clear()
        ElseIf i = MsgBoxResult.Ok Then
            ' i is reused as a count of the selections processed so far. It is compared with the
            ' selection count to decide whether to insert another row.
            i = 0
            Row = DG.CurrentRow.Index
            For Each row1 As DataGridViewRow In F.DG.SelectedRows
                ' Each selected dialog row is matched by the Number in its column 0. A failed
                ' match writes nothing and leaves Row where it is, so the next selection fills the
                ' same grid row.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & F.DG.Item(0, row1.Index).Value, "Stock_A", DS)
                i = i + 1
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) Then
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString

                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then
                            DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                        End If
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString

                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then
                            DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                    Call Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    If i < F.DG.SelectedRows.Count Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    Application.DoEvents()
                End If
                ' DS is cleared after each selection so every lookup starts with an empty Stock_A
                ' table.
                DS.Clear()
            Next
        End If
        ' The dialog is disposed on every result path, including Cancel.
        F.Dispose()
    End Sub
End Class
