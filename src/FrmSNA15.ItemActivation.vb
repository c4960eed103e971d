' Runs in-place editing for the cells of DG: a key press picks an editor for the column, lays it
' over the cell, and a later commit writes the editor's value back. pEditGrid chooses among
' ACombo1, Text1 and TDate by column and by Users_Check(11), loading combo lists first and then
' calling Activation_Item, which sets bDoNotEdit, records LastRow and LastCol, and places the
' editor. PSetCellValue is the matching commit step: it writes from whichever editor is visible,
' hides it and clears bDoNotEdit, so it follows an Activation_Item call. Activation_FrmAL6 opens
' FrmALA6 and fills one or more rows of DG from Stock_A records, inserting rows as needed and
' calling Sum_Qty for each.
Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Commits the open editor's text back to DG's cell at Col, Row. Text1 is checked before TDate
    ''' and ACombo1, so only the first visible editor in that order is written and hidden.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Int32, ByVal Row As Int32)
        ' With this in force any failing statement, such as a bad cell index, is skipped and the
        ' rest still runs, so bDoNotEdit is still cleared at the end.
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' Which columns are numeric depends on the layout: with Users_Check(11) set they
                ' are 8 and 10 through 14, otherwise 7 through 14. Val keeps only the leading
                ' number, so "12abc" stores 12 and an empty box stores 0.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    ' Sum_Qty runs after the cell holds its new number, so it reads the updated
                    ' value.
                    Sum_Qty(Col, Row)
                ElseIf Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    ' Columns that are not numeric in the current layout, such as 9 when
                    ' Users_Check(11) is set, pass the raw text to Check_Wafa instead of storing
                    ' it here.
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                ' The date is stored as a string in yyyy/MM/dd form; pEditGrid assigns that string
                ' back to TDate.Value when the cell is edited again.
                .Item(Col, Row).Value = Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
        End With
        ' This reset pairs with Activation_Item setting the flag to True and marks the end of the
        ' edit.
        bDoNotEdit = False
    End Sub

    ''' <summary>
    ''' Shows one editor over DG's current cell: A = 1 uses ACombo1, 2 uses Text1, 3 uses TDate. Any
    ''' other value only records the position and sets bDoNotEdit.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        ' Raised before the editor appears and lowered again by PSetCellValue.
        bDoNotEdit = True

        ' LastRow and LastCol keep the cell being edited, and the MaxLength choices below are
        ' taken from that column.
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With ACombo1
                Dim tRec As Rectangle
                With DG.CurrentCell
                    tRec = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With

                ' Combo limits by column: 0 and 1 allow 50 characters, and columns 5, 6, 7 and 9
                ' get limits that depend on Users_Check(11). A column outside these cases gets no
                ' new limit and keeps the MaxLength left from the previous edit.
                If LastCol = 0 Or LastCol = 1 Then
                    .MaxLength = 50
                ElseIf LastCol = 5 And Users_Check(11) = True Then
                    .MaxLength = 30
                ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) = True Then
                    .MaxLength = 50
                ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                    .MaxLength = 50
                ElseIf LastCol = 9 And Users_Check(11) = True Then
                    .MaxLength = 10
                End If
                ' Matching the cell's size lets the editor cover the cell exactly.
                .Size = DG.CurrentCell.Size

                ' The left edge mirrors the cell's offset from DG's right side: with DG.Left 10,
                ' DG.Width 500, a cell at 100 and 80 wide, Left is 500 - 80 - 100 + 10 = 330. Top
                ' only needs DG's own offset added.
                .Left = DG.Width - tRec.Width - tRec.Left + DG.Left
                .Top = tRec.Top + DG.Top

                ' Copying the cell's colours keeps the editor looking like the cell it covers.
                .BackColor = DG.CurrentCell.Style.BackColor
                .ForeColor = DG.CurrentCell.Style.ForeColor
                .Visible = True
                ' Focus is taken last, so keys that pEditGrid sends afterwards reach this editor.
                .Focus()
            End With
        ElseIf A = 2 Then
            With Text1
                Dim tRec As Rectangle
                With DG.CurrentCell
                    tRec = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With

                ' Text limits: 20 for column 2, 50 for columns 3 and 15, 30 for column 4, and 12
                ' for every other column, which includes the numeric ones.
                If LastCol = 2 Then
                    .MaxLength = 20
                ElseIf LastCol = 3 Or LastCol = 15 Then
                    .MaxLength = 50
                ElseIf LastCol = 4 Then
                    .MaxLength = 30
                Else
                    .MaxLength = 12
                End If
                .Size = DG.CurrentCell.Size

                .Left = DG.Width - tRec.Width - tRec.Left + DG.Left
                .Top = tRec.Top + DG.Top

                .BackColor = DG.CurrentCell.Style.BackColor
                .ForeColor = DG.CurrentCell.Style.ForeColor
                .Visible = True
                .Focus()
            End With
        ElseIf A = 3 Then
            With TDate
                Dim tRec As Rectangle
                With DG.CurrentCell
                    tRec = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With

                ' TDate gets no length limit; it is only sized, placed and coloured like the other
                ' editors.
                .Size = DG.CurrentCell.Size
                .Left = DG.Width - tRec.Width - tRec.Left + DG.Left
                .Top = tRec.Top + DG.Top
                .BackColor = DG.CurrentCell.Style.BackColor
                .ForeColor = DG.CurrentCell.Style.ForeColor
                .Visible = True
                .Focus()
            End With
        End If

    End Sub

    ''' <summary>
    ''' Opens FrmALA6 and copies the chosen Stock_A items into DG starting at the current row.
    ''' ttCode, ttName and ttGroup go to tCode, tName and tGroup before the dialog is shown. The Row
    ''' argument is replaced by DG's current row whenever the dialog returns Yes or OK.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Int32)
        On Error Resume Next
        ' Nothing happens unless Users_CheckL(11) is set.
        If Users_CheckL(11) = True Then
            Dim tSearch As New FrmALA6
            With tSearch
                tCode = ttCode
                tName = ttName
                tGroup = ttGroup
                ' Yes loads every record marked in SSelect, and OK loads one record per row
                ' selected in tSearch.DG. Any other result changes nothing in DG.
                i = .ShowDialog(Me)
                If i = DialogResult.Yes Then
                    Row = DG.CurrentRow.Index

                    ' SSP(1) is appended to the filter as given, ahead of the ordering by Code.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                    ' Each record fills one row. A new row is inserted below after every record
                    ' but the last, so 3 records starting at row 4 fill rows 4, 5 and 6 and insert
                    ' only rows 5 and 6.
                    For Item As Int32 = 1 To DS.Tables("Stock_A").Rows.Count
                        ' Column 0 gets Users_Stock only when empty, so a value already present is
                        ' kept.
                        If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("SGroup").ToString
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Code").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("NameA").ToString

                        ' The two layouts put fields in different columns. With Users_Check(11)
                        ' set, DefType picks Type1 and Serial1 or Type2 and Serial2 for columns 9
                        ' and 4, and the price in column 12 uses that chosen type.
                        If Users_Check(11) = True Then
                            If CBool(DS.Tables("Stock_A").Rows(Item - 1).Item("DefType").ToString) = True Then
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Type1").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Serial1").ToString
                            Else
                                DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Type2").ToString
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Serial2").ToString
                            End If
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Mensure").ToString
                            DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Color").ToString
                            ' A quantity of 0 or a non-numeric value becomes 1, while an existing
                            ' quantity stays.
                            If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("NH").ToString
                            ' A non-zero Users_ACC_T_VAT overrides the record's own VAT in column
                            ' 11.
                            If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("VAT").ToString
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            ' Column 18 is filled from Read_Balance only when Users_CheckL(16) is
                            ' set; otherwise it is left as it was.
                            If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                        Else
                            ' Without Users_Check(11), DefType only picks the serial, and the
                            ' price in column 12 always uses Type1.
                            If CBool(DS.Tables("Stock_A").Rows(Item - 1).Item("DefType").ToString) = True Then
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Serial1").ToString
                            Else
                                DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Serial2").ToString
                            End If
                            DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Mensure").ToString
                            DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("Color").ToString
                            If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                            DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("NumType").ToString
                            ' Column 9 is column 7 times column 8 rounded to Users_Digits places:
                            ' 2 times 12 with 2 digits gives 24, and a blank quantity has already
                            ' become 1.
                            DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                            DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("VAT").ToString
                            DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(Item - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            ' In this layout Read_Balance gets an empty type, and columns 5 and 6
                            ' take the place of 6 and 7.
                            If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                        DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(Item - 1).Item("NameE").ToString
                        ' Read_KG receives the current record's index and column 9, which holds
                        ' the type in one layout and the computed product in the other.
                        DG.Item(20, Row).Value = Read_KG(DS, Item - 1, DG.Item(9, Row).Value)
                        ' Sum_Qty is given the current column, not a fixed one.
                        Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                        If Item < DS.Tables("Stock_A").Rows.Count Then
                            Row = Row + 1
                            DG.Rows.Insert(Row)
                            ' Moving the current cell to the inserted row keeps
                            ' DG.CurrentCell.ColumnIndex the same for the next record.
                            DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        End If
                        ' DoEvents lets the form repaint and handle input between records of a
                        ' long fill.
                        Application.DoEvents()
                    Next Item
                    ' DS is emptied once the fill ends so its Stock_A rows do not remain for the
                    ' next read.
                    DS.Clear()
                ElseIf i = DialogResult.OK Then
                    ' i is reused as a count of processed selections, since the dialog result is
                    ' no longer needed.
                    i = 0
                    Row = DG.CurrentRow.Index
                    Dim bRowPending As Boolean = False
                    For Each R As DataGridViewRow In tSearch.DG.SelectedRows
                        ' Each selection looks up its record by the Number held in column 0 of
                        ' that selected row.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & tSearch.DG.Item(0, R.Index).Value, "Stock_A", DS)
                        i = i + 1

                        ' A selection with no matching record fills nothing, inserts nothing and
                        ' leaves bRowPending as it was.
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            ' Filling a row clears the flag, because the row inserted last now has
                            ' data.
                            bRowPending = False
                            If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                            DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString

                            ' The fill below matches the Yes path column for column, reading
                            ' Rows(0) of the single-record result.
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
                                If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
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
                                DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                                DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                                If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                                DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                                If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                            End If
                            DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                            DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                            Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                            ' Counting with i, a row is inserted after every selection except the
                            ' last. If 3 rows are selected and the third has no record, the row
                            ' inserted after the second stays flagged and is removed after the
                            ' loop.
                            If i < tSearch.DG.SelectedRows.Count Then
                                Row = Row + 1
                                DG.Rows.Insert(Row)
                                DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                                bRowPending = True
                            End If
                            Application.DoEvents()
                        End If
                        ' DS is emptied after each selection, found or not, before the next
                        ' lookup.
                        DS.Clear()
                    Next
                    ' A row inserted ahead of selections that had no record is removed again.
                    If bRowPending Then DG.Rows.RemoveAt(Row)
                End If
                ' The dialog is disposed on every result, since it was created with New here.
                .Dispose()
            End With
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor that fits column Col for the key typed in DG. Columns above 17 are never
    ''' edited here, and key codes 13 and 27 open nothing.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Int32, ByVal Row As Int32)
        On Error Resume Next
        If Col > 17 Then Exit Sub
        With DG
            ' Enter (13) and Escape (27) fall through with no editor opened.
            If Not (Asc(KeyCode) = 13 Or Asc(KeyCode) = 27) Then
                ' Code 0 (F2) opens the editor holding the cell's current value. Any other key opens
                ' it empty and feeds that key in.
                If Asc(KeyCode) = 0 Then
                    ' Combo lists are loaded before Activation_Item shows the combo, and the cell
                    ' text is set after it, so both the list and the current value are in place
                    ' when focus arrives.
                    If Col = 0 Then
                        Read_Stock(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = DG.Item(Col, Row).Value
                    ElseIf Col = 5 And Users_Check(11) = True Then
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
                        ' An empty date cell starts from SDate.Value; otherwise the stored string
                        ' is loaded into TDate.
                        If DG.Item(Col, Row).Value = "" Then
                            TDate.Value = SDate.Value
                        Else
                            TDate.Value = DG.Item(Col, Row).Value
                        End If
                    Else
                        ' Columns without a list, including the numeric ones, use Text1 filled
                        ' with the cell's value.
                        Activation_Item(2)
                        Text1.Text = DG.Item(Col, Row).Value
                    End If
                    ' {End} puts the caret after the loaded text; the date columns skip it because
                    ' TDate is used there.
                    If Not Col = 16 And Not Col = 17 Then
                        SendKeys.Send("{End}")
                    End If
                Else
                    If Col = 0 Then
                        Read_Stock(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        ' SendKeyText turns the typed key into text for SendKeys, which delivers
                        ' it to the editor that has just taken focus, so the typed character
                        ' starts the new value.
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 1 Then
                        Read_SGroup(ACombo1)
                        Activation_Item(1)
                        ACombo1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                    ElseIf Col = 4 And (Asc(KeyCode) = 22) Then
                        Activation_Item(2)
                        Text1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        SendKeys.Send("{End}")
                    ElseIf Col = 4 And Not (Asc(KeyCode) = 22) Then
                        Activation_Item(2)
                        ' Any other key in column 4 is written straight into Text1 rather than
                        ' sent, with the caret placed after it.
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
                        Activation_Item(3)
                        If DG.Item(Col, Row).Value = "" Then
                            TDate.Value = SDate.Value
                        Else
                            TDate.Value = DG.Item(Col, Row).Value
                        End If
                    Else
                        ' The remaining columns open Text1 empty, send the typed key, then move
                        ' the caret to the end.
                        Activation_Item(2)
                        Text1.Text = ""
                        SendKeys.Send(SendKeyText(KeyCode))
                        SendKeys.Send("{End}")
                    End If
                End If
            End If
        End With
    End Sub

End Class
