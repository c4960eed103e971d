' Handles in-place editing of the cells of DG for FrmSNA12, and filling DG rows from items picked
' in a FrmALA6 dialog. pEditGrid chooses one of three floating editors for the cell from its
' column and from Users_Check(11): the list ACombo1, the text box Text1 or the date picker TDate.
' It fills the list where one is needed, then calls Activation_Item to lay that editor over the
' cell and give it focus. PSetCellValue later writes the visible editor's value back into the
' cell, hides the editor and clears bDoNotEdit, which Activation_Item set. Activation_FrmAL6
' copies the dialog's chosen Stock_A records into consecutive DG rows, inserting rows as it goes
' and reusing DS for each read. Users_Check(11) moves several columns by one, so the column
' numbers used in each method must stay in step with the numbers used in the others.
Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Commits the editor to cell (Col, Row). Only the first visible editor is used, checked in the
    ''' order Text1, TDate, ACombo1. If none is visible, the only effect is clearing bDoNotEdit.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        'On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' Numeric columns are 8 and 10 to 14 when Users_Check(11) is True, and 7 to 14
                ' when it is False. Val keeps only the leading number, so "12abc" is stored as 12
                ' and "abc" as 0. Sum_Qty then runs for the changed cell.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    If Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                        .Item(Col, Row).Value = Val(Text1.Text)
                        Sum_Qty(Col, Row)
                    Else
                        ' Every other Text1 column goes through Check_Wafa as raw text. For
                        ' example, column 9 with Users_Check(11) True fails the test above (not 8,
                        ' not 10 to 14) and also the test below (flag not False), so it ends up
                        ' here.
                        Check_Wafa(Text1.Text, Col, Row)
                    End If
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                ' The date is stored as text in yyyy/MM/dd form, and pEditGrid converts that text
                ' back into TDate.Value when the cell is edited again.
                .Item(Col, Row).Value = Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
        End With
        ' This runs on every path, so the editing lock that Activation_Item set is always released
        ' once the value is committed.
        bDoNotEdit = False
    End Sub
    ''' <summary>
    ''' Shows an editor over the current cell: A = 1 for ACombo1, 2 for Text1, 3 for TDate. LastRow
    ''' and LastCol record the cell being edited. For any other value of A, only those two fields
    ''' and bDoNotEdit change.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        'On Error Resume Next
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                Dim a1 As System.Drawing.Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Sets the combo's length limit by column and by Users_Check(11). A column
                ' matching no branch keeps whatever MaxLength the combo had from its previous use.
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
                ' Takes the cell's size so the editor covers the cell exactly; the cell's colours
                ' are copied below so the editor blends in.
                ACombo1.Size = DG.CurrentCell.Size
                ' Mirrors the cell rectangle horizontally inside DG. For example, with DG.Left 10,
                ' DG.Width 500, rectangle Left 100 and rectangle Width 80, the editor's Left is
                ' 500 - 80 - 100 + 10 = 330. Top is the rectangle's Top shifted by DG.Top.
                ACombo1.Left = DG.Width - a1.Width - a1.Left + DG.Left
                ACombo1.Top = a1.Top + DG.Top
                ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With DG.CurrentCell
                Dim A1 As System.Drawing.Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Text limits: column 2 takes 20 characters, columns 3 and 15 take 50, column 4
                ' takes 30, and every other column (including the numeric ones) takes 12.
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
                Text1.Left = DG.Width - A1.Width - A1.Left + DG.Left
                Text1.Top = A1.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        ElseIf A = 3 Then
            With DG.CurrentCell
                Dim a2 As System.Drawing.Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' The date picker has no length limit; it is only sized, placed, coloured and
                ' focused, in the same way as the other editors.
                TDate.Size = DG.CurrentCell.Size
                TDate.Left = DG.Width - a2.Width - a2.Left + DG.Left
                TDate.Top = a2.Top + DG.Top
                TDate.BackColor = DG.CurrentCell.Style.BackColor
                TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                TDate.Visible = True
                TDate.Focus()
            End With
        End If
    End Sub
    ''' <summary>
    ''' Works only when Users_CheckL(11) is True. The three codes go into the form-level fields
    ''' tCode, tName and tGroup before the dialog is shown modally. ShowDialog returns a
    ''' DialogResult, so 6 is Yes and 1 is OK. The incoming Row argument is replaced by the current
    ''' row index in both branches.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        'On Error Resume Next
        If Users_CheckL(11) = True Then
            Dim A3 As New FrmALA6
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            i = A3.ShowDialog(Me)
            Dim x As Integer
            If i = 6 Then
                Row = DG.CurrentRow.Index
                ' The Yes branch reads every Stock_A record whose SSelect is 'X', with SSP(1)
                ' appended to the condition, ordered by Code.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                ' x counts from 1, so each record is read at index x - 1. For example, three
                ' records starting at row 4 fill row 4, then insert and fill row 5, then insert
                ' and fill row 6. No row is inserted after the last record.
                For x = 1 To DS.Tables("Stock_A").Rows.Count
                    ' Column 0 gets Users_Stock only when it is empty, so a value the user already
                    ' entered is kept.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("NameA").ToString
                    ' Layout when Users_Check(11) is True: 4 is serial, 6 is measure, 7 is colour,
                    ' 8 is quantity, 9 is type. When it is False: 4 is serial, 5 is measure, 6 is
                    ' colour, 7 is quantity, 8 is NumType, and 9 holds a computed product.
                    If Users_Check(11) = True Then
                        ' DefType's text is converted for comparison with True. A true value
                        ' selects Type1 and Serial1; anything else selects Type2 and Serial2.
                        If DS.Tables("Stock_A").Rows(x - 1).Item("DefType").ToString = True Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Color").ToString
                        ' The quantity defaults to 1 only when it is empty or zero, so an existing
                        ' quantity on the row is kept.
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("NH").ToString
                        ' A non-zero Users_ACC_T_VAT overrides the item's own VAT value for column
                        ' 11.
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("VAT").ToString
                        End If
                        ' The unit price depends on the item code, the type now in column 9 and
                        ' the form's SCode, TSale, SolM and SMoney values. Column 9 must therefore
                        ' be filled before this call.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        ' The balance in column 18 is read only when Users_CheckL(16) is True,
                        ' using the stock, measure, colour and type cells already filled on this
                        ' row.
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(x - 1).Item("DefType").ToString = True Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("NumType").ToString
                        ' Column 9 is quantity times NumType, rounded to Users_Digits places. For
                        ' example, quantity 2.5 and NumType 4 give 10.
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("VAT").ToString
                        End If
                        ' This layout has no type column, so the price always uses the record's
                        ' Type1, whatever DefType is. The balance below is read with an empty
                        ' type.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(x - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(x - 1).Item("NameE").ToString
                    ' Column 20 comes from Read_KG using the same DS row and column 9. Column 9
                    ' holds the type or the computed product, depending on the layout.
                    DG.Item(20, Row).Value = Read_KG(DS, x - 1, DG.Item(9, Row).Value)
                    ' Sum_Qty is given the current column, not a fixed quantity column, and it
                    ' runs once for each row filled.
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    If x < DS.Tables("Stock_A").Rows.Count Then
                        Row += 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets pending window messages run between rows, so DG repaints
                    ' during long fills.
                    Application.DoEvents()
                Next
                ' Clears DS so it holds no Stock_A rows from this fill when it is used again.
                DS.Clear()
            ElseIf i = 1 Then
                ' The OK branch reuses i as a count of the dialog's selected rows processed so
                ' far. It is compared with the selection count to decide whether another row is
                ' needed.
                i = 0
                Row = DG.CurrentRow.Index
                For Each Rows As DataGridViewRow In A3.DG.SelectedRows
                    ' Each selected dialog row supplies the Number in its column 0, and the
                    ' matching Stock_A record is looked up by that Number.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & A3.DG.Item(0, Rows.Index).Value, "Stock_A", DS)
                    ' The counter goes up before the record is checked, so a selection with no
                    ' matching record still counts toward the row-insertion test below.
                    i += 1
                    ' Only the first matching record is copied. The column mapping from here on is
                    ' the same as in the Yes branch.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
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
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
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
                        ' A new row is inserted below only while selections remain, so the last
                        ' selection fills its row without adding a blank row.
                        If i < A3.DG.SelectedRows.Count Then
                            Row += 1
                            DG.Rows.Insert(Row)
                            DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    ' DS is cleared after each selection so the next lookup's rows are not mixed
                    ' with this one's.
                    DS.Clear()
                Next
            End If
            ' The dialog is disposed only after its selected rows have been read, because the OK
            ' branch needs A3.DG after ShowDialog returns.
            A3.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Opens the right editor for cell (Col, Row) when a key arrives. Only columns below 18 are
    ''' handled, and Enter (13) and Escape (27) are ignored.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        'On Error Resume Next
        If Col < 18 Then
            If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
                ' Code 0 (F2) opens the editor holding the cell's current value. Any other key opens
                ' it empty and replays that key into it.
                If Asc(KeyCode) = 0 Then
                    If Col = 0 Then
                        ' Each combo is filled before Activation_Item shows it, and the cell's
                        ' current text is then loaded so the user edits the existing value.
                        Read_Stock(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = True Then
                        ' The serial list (and the type list below) is built for the item code
                        ' held in column 2 of the same row.
                        Read_Serial(ACombo1, DG.Item(2, Row).Value)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = True Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 7 And Users_Check(11) = True Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 9 And Users_Check(11) = True Then
                        Read_Type(ACombo1, DG.Item(2, Row).Value)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 16 Or Col = 17 Then
                        Activation_Item(3)
                        ' An empty date cell opens on SDate's date. Otherwise the stored
                        ' yyyy/MM/dd text is converted back into a date.
                        If DG.Item(Col, Row).Value = "" Then
                            TDate.Value = SDate.Value
                        Else
                            TDate.Value = DG.Item(Col, Row).Value
                        End If
                    Else
                        ' Any column without a list or date editor (for example 2, 3, 4 and the
                        ' numeric columns) is edited as plain text in Text1.
                        Activation_Item(2)
                        Text1.Text = DG.Item(Col, Row).Value
                    End If
                    ' Moves the caret to the end of the loaded text. Date columns are skipped
                    ' because TDate has no text caret.
                    If Col <> 16 And Col <> 17 Then SendKeys.Send("{End}")
                Else
                    ' In the typed-key path, each editor opens empty and the key is replayed into
                    ' it through SendKeyText, so the key becomes the first character.
                    If Col = 0 Then
                        Read_Stock(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 And Asc(KeyCode) = 22 Then
                        Activation_Item(2)
                        Text1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        SendKeys.Send("{End}")
                    ElseIf Col = 4 And Asc(KeyCode) <> 22 Then
                        Activation_Item(2)
                        ' Any other key in column 4 is placed directly as the text instead of
                        ' being replayed, and the caret is put after it.
                        Text1.Text = KeyCode
                        Text1.SelectionStart = Text1.Text.Length
                    ElseIf Col = 5 And Users_Check(11) = True Then
                        Read_Serial(ACombo1, DG.Item(2, Row).Value)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = True Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 7 And Users_Check(11) = True Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 5 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Mensure")
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 6 And Users_Check(11) = False Then
                        Read_Text(ACombo1, "Stock_B", "Color")
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 9 And Users_Check(11) = True Then
                        Read_Type(ACombo1, DG.Item(2, Row).Value)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 16 Or Col = 17 Then
                        ' Date columns ignore the typed key itself; the key only opens TDate on
                        ' the cell's date, or on SDate's date when the cell is empty.
                        Activation_Item(3)
                        If DG.Item(Col, Row).Value = "" Then
                            TDate.Value = SDate.Value
                        Else
                            TDate.Value = DG.Item(Col, Row).Value
                        End If
                    Else
                        ' Other columns clear Text1, replay the key and then send End, so typing
                        ' continues after the first character.
                        Activation_Item(2)
                        Text1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        SendKeys.Send("{End}")
                    End If
                End If
            End If
        End If
    End Sub
End Class
