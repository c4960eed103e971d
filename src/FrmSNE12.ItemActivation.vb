' Handles in-place editing of the item grid DG and filling it from the item picker. pEditGrid
' reacts to a key on a cell by loading the right list and calling Activation_Item. Activation_Item
' lays a combo box, text box or date picker over the cell and sets bDoNotEdit. PSetCellValue later
' writes that editor's value into the cell, recalculates numeric columns through Sum_Qty, hides
' the editor and clears bDoNotEdit. Activation_FrmAL6 opens FrmALE6 and fills one or more grid
' rows from Stock_A for the chosen items, with columns 5 to 9 laid out by Users_Check(11) as in
' Ref.
Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form

#Region "Routine SetData"
    ''' <summary>
    ''' Commits whichever overlay editor is visible into DG at (Col, Row), checking Text1 first,
    ''' then TDate, then ACombo1, and hides it. Numeric columns are 8 and 10 to 14 in mode 11, and 7
    ''' to 14 otherwise. They store Val of the text, so "12abc" becomes 12 and empty text becomes 0,
    ''' and Sum_Qty then recalculates the row. Other text and every combo value go to Check_Wafa
    ''' with the target cell instead.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        Dim oDrGrid As DataGridView = DG
        If Text1.Visible = True Then
            ' In mode 11, column 9 is a combo column, so only column 8 and columns 10 to 14 count
            ' as numeric here.
            If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                oDrGrid.Item(Col, Row).Value = Val(Text1.Text)
                Sum_Qty(Col, Row)
            Else
                If Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                    oDrGrid.Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    Check_Wafa(Text1.Text, Col, Row)
                End If
            End If
            Text1.Visible = False
        Else
            If TDate.Visible = True Then
                ' Dates are stored as dd/MM/yyyy text, the same form Ref writes.
                oDrGrid.Item(Col, Row).Value = Format(TDate.Value, "dd/MM/yyyy")
                TDate.Visible = False
            Else
                If ACombo1.Visible = True Then
                    Check_Wafa(ACombo1.Text, Col, Row)
                    ACombo1.Visible = False
                End If
            End If
        End If
        ' This flag is cleared even when no editor was visible, which ends the edit that
        ' Activation_Item began.
        bDoNotEdit = False
        oDrGrid = Nothing
    End Sub

    ''' <summary>
    ''' Shows one overlay editor over DG's current cell: 1 for the ACombo1 combo box, 2 for the
    ''' Text1 text box and 3 for the TDate picker. Any other value only records the cell and sets
    ''' bDoNotEdit. The editor copies the cell's size and colors, so it looks like the cell while it
    ''' is being typed into.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        ' LastRow and LastCol remember which cell is being edited, taken from the current cell at
        ' the moment editing starts.
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                ' GetCellDisplayRectangle is relative to the grid, so DG.Left and DG.Top are added
                ' to it. The editor therefore lines up only when it sits in the same container as
                ' DG.
                Dim newRect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' The combo length limit depends on the column. A combo column not listed here
                ' keeps whatever limit the previous edit left.
                If LastCol = 0 Or LastCol = 1 Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 5 And Users_Check(11) = True Then
                    ACombo1.MaxLength = 30
                ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) = True Then
                    ACombo1.MaxLength = 50
                ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                    ACombo1.MaxLength = 50
                ElseIf LastCol = 9 And Users_Check(11) = True Then
                    ACombo1.MaxLength = 10
                End If
                ACombo1.Size = DG.CurrentCell.Size
                ACombo1.Left = newRect.Left + DG.Left
                ACombo1.Top = newRect.Top + DG.Top
                ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With DG.CurrentCell
                Dim newRect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 2 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 4 Then
                    Text1.MaxLength = 30
                Else
                    ' Any other text column, including the numeric ones, is limited to 12
                    ' characters.
                    Text1.MaxLength = 12
                End If
                Text1.Size = DG.CurrentCell.Size
                Text1.Left = newRect.Left + DG.Left
                Text1.Top = newRect.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        ElseIf A = 3 Then
            With DG.CurrentCell
                Dim newRect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                TDate.Size = DG.CurrentCell.Size
                TDate.Left = newRect.Left + DG.Left
                TDate.Top = newRect.Top + DG.Top
                TDate.BackColor = DG.CurrentCell.Style.BackColor
                TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                TDate.Visible = True
                TDate.Focus()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Runs the item picker when Users_CheckL(11) allows it and copies the chosen Stock_A items
    ''' into DG from the current row down. tCode, tName and tGroup are set before ShowDialog. A Yes
    ''' result (6) loads every item with SSelect = 'X', with SSP(1) appended to that condition. An
    ''' OK result (1) loads each row selected in the picker's own grid. Every item after the first
    ''' goes into a newly inserted row, so existing lines shift down instead of being overwritten.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        Dim PbForm As FrmALE6, v As Integer, vRow As DataGridViewRow
        On Error Resume Next
        If Users_CheckL(11) = True Then
            PbForm = New FrmALE6
            tCode = ttCode : tName = ttName : tGroup = ttGroup
            i = PbForm.ShowDialog(Me)
            If i = 6 Then
                ' The Row argument is replaced here by the grid's current row, so the value passed
                ' in is not used after this point.
                Row = DG.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For v = 1 To DS.Tables("Stock_A").Rows.Count
                    ' An empty stock cell takes the user's default Users_Stock; a stock already
                    ' entered in the row is kept.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("NameA").ToString
                    ' In mode 11, the item's DefType flag picks Type1 with Serial1 or Type2 with
                    ' Serial2, written to columns 9 and 4.
                    If Users_Check(11) = True Then
                        If CBool(DS.Tables("Stock_A").Rows(v - 1).Item("DefType").ToString) = True Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Color").ToString
                        ' Quantity is set to 1 only when it is empty or zero, so a quantity typed
                        ' before picking is kept.
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("NH").ToString
                        ' A nonzero Users_ACC_T_VAT overrides the item's own VAT rate.
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("VAT").ToString
                        End If
                        ' The price comes from Get_UPrice using the code, SCode, the chosen type,
                        ' TSale, SolM and SMoney. In the other layout, the type passed is always
                        ' Type1.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(v - 1).Item("DefType").ToString) = True Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("NumType").ToString
                        ' Column 9 is the quantity times NumType, rounded to Users_Digits places;
                        ' for example, a quantity of 3 with NumType 12 gives 36.
                        DG.Item(9, Row).Value = Math.Round((Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value)), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("VAT").ToString
                        End If
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(v - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(v - 1).Item("NameE").ToString
                    DG.Item(20, Row).Value = Read_KG(DS, v - 1, DG.Item(9, Row).Value)
                    ' Sum_Qty recalculates the row only after all of its cells are filled.
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    ' A new row is inserted below only while more items remain, and the current
                    ' cell moves to it so that the next pass fills it.
                    If v < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1 : DG.Rows.Insert(Row) : DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    ' Lets the form repaint and respond between items while many rows are being
                    ' filled.
                    Application.DoEvents()
                Next
                ' DS.Clear empties every table in the shared data set, not only Stock_A.
                DS.Clear()
            ElseIf i = 1 Then
                ' i is reused here as a counter of the picker rows handled so far.
                i = 0 : Row = DG.CurrentRow.Index
                With PbForm
                    For Each vRow In .DG.SelectedRows
                        ' Each selected picker row is looked up in Stock_A by the value in the
                        ' first column of the picker grid.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & .DG.Item(0, vRow.Index).Value, "Stock_A", DS)
                        i = i + 1
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                            DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            If Users_Check(11) = True Then
                                If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) = True Then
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
                                If Users_ACC_T_VAT <> 0 Then
                                    DG.Item(11, Row).Value = Users_ACC_T_VAT
                                Else
                                    DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                                End If
                                DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                                If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                            Else
                                If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) = True Then
                                    DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                                DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                                DG.Item(9, Row).Value = Math.Round((Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value)), Users_Digits)
                                DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                                If Users_ACC_T_VAT <> 0 Then
                                    DG.Item(11, Row).Value = Users_ACC_T_VAT
                                Else
                                    DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                                End If
                                DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                                If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                            End If
                            DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                            DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                            Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                            ' i counts every selected row handled, including any whose lookup
                            ' found nothing, and a row is inserted only while more selected rows
                            ' remain.
                            If i < .DG.SelectedRows.Count Then
                                Row = Row + 1 : DG.Rows.Insert(Row) : DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                            End If
                            Application.DoEvents()
                        End If
                        DS.Clear()
                    Next
                End With
            End If
            ' The dialog is disposed after either result, but only on the path where it was
            ' created.
            PbForm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Starts editing cell (Col, Row) from a key press. Columns 18 and above are never edited, and
    ''' codes 13 and 27 open no editor. Combo columns first load their list: stock, group, or the
    ''' serial or type list for the row's code, or Read_Text over Stock_B's Mensure or Color field.
    ''' They then show ACombo1. Columns 16 and 17 use TDate, and every other column uses Text1.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Col >= 18 Then Exit Sub
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' Code 0 (F2) opens the editor holding the cell's current value. Any other key opens it
            ' empty and replays that key into it.
            If Asc(KeyCode) = 0 Then
                If Col = 0 Then
                    ' The list is filled before Activation_Item shows the combo, and the text is
                    ' set after it, so the editor opens holding the cell's current value.
                    Read_Stock(ACombo1) : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 1 Then
                    Read_SGroup(ACombo1) : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) = True Then
                    ' Serial and type lists depend on the item code in column 2 of the same row.
                    Read_Serial(ACombo1, DG.Item(2, Row).Value) : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) = True Then
                    Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 7 And Users_Check(11) = True Then
                    Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 6 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 9 And Users_Check(11) = True Then
                    Read_Type(ACombo1, DG.Item(2, Row).Value) : Activation_Item(1) : ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 16 Or Col = 17 Then
                    Activation_Item(3)
                    ' An empty date cell opens at SDate's value; otherwise Cell_Date turns the
                    ' stored text back into a date.
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = Cell_Date(DG.Item(Col, Row).Value)
                    End If
                Else
                    Activation_Item(2) : Text1.Text = DG.Item(Col, Row).Value
                End If
                ' Sending End puts the caret after the existing text so that typing adds to it;
                ' the date picker skips this step.
                If Col <> 16 And Col <> 17 Then SendKeys.Send("{End}")
            Else
                If Col = 0 Then
                    ' The editor is cleared and SendKeyText converts the pressed character, so
                    ' SendKeys types it into the editor that Activation_Item just focused.
                    Read_Stock(ACombo1) : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 1 Then
                    Read_SGroup(ACombo1) : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                    Activation_Item(2) : Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                    Activation_Item(2) : Text1.Text = KeyCode : Text1.SelectionStart = Text1.Text.Length
                ElseIf Col = 5 And Users_Check(11) = True Then
                    Read_Serial(ACombo1, DG.Item(2, Row).Value) : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) = True Then
                    Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 7 And Users_Check(11) = True Then
                    Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 5 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Mensure") : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 6 And Users_Check(11) = False Then
                    Read_Text(ACombo1, "Stock_B", "Color") : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 9 And Users_Check(11) = True Then
                    Read_Type(ACombo1, DG.Item(2, Row).Value) : Activation_Item(1) : ACombo1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 16 Or Col = 17 Then
                    Activation_Item(3)
                    ' A date column opens the picker at the cell's date, or at SDate's value when
                    ' empty; the pressed key itself is not replayed.
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = Cell_Date(DG.Item(Col, Row).Value)
                    End If
                Else
                    ' Default text columns open Text1 empty, replay the key and then move the
                    ' caret to the end.
                    Activation_Item(2) : Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub
#End Region

End Class
