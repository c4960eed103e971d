' Handles in-place editing of grid DG through three overlay controls, and fills grid rows from an
' item picker. pEditGrid chooses the editor for a cell by column and by Users_Check(11), which
' switches between two column layouts. It fills any combo list and calls Activation_Item to place
' and focus ACombo1, Text1 or TDate over the cell. Activation_Item sets bDoNotEdit, which stays
' True until PSetCellValue writes the visible editor's value back, hides it and clears the flag.
' Activation_FrmAL6 opens FrmALA6 and copies the chosen Stock_A items into consecutive rows,
' inserting rows as needed. All four methods use On Error Resume Next, so a failing step is
' skipped and the following ones still run.
Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits whichever overlay is visible, checked in the order Text1, TDate, ACombo1. Only the
    ''' first visible one is written and hidden.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' The numeric columns depend on the layout: 8 and 10 to 14 with Users_Check(11),
                ' otherwise 7 to 14. These cells store Val of the text, so "12abc" becomes 12, and
                ' Sum_Qty then recalculates the row.
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    If Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                        .Item(Col, Row).Value = Val(Text1.Text)
                        Sum_Qty(Col, Row)
                    Else
                        ' All other text columns go through Check_Wafa with the raw text.
                        Check_Wafa(Text1.Text, Col, Row)
                    End If
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                ' Date cells hold text in yyyy/MM/dd form; CmdInv_Click reads them back with
                ' CDate.
                .Item(Col, Row).Value = Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' The flag set by Activation_Item is cleared even when no overlay was visible.
            bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' A chooses the overlay: 1 for ACombo1, 2 for Text1, 3 for TDate. Each is sized to the current
    ''' cell, given the cell's colours, shown and focused.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Dim Rec As Rectangle
        With DG
            bDoNotEdit = True
            ' LastRow and LastCol record the cell being edited, and the MaxLength choices below
            ' test LastCol.
            LastRow = .CurrentCell.RowIndex
            LastCol = .CurrentCell.ColumnIndex
            If A = 1 Then
                With .CurrentCell
                    Rec = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    ' MaxLength follows the column and the layout. A column that matches no
                    ' branch, such as 9 when Users_Check(11) is False, keeps whatever MaxLength
                    ' ACombo1 had from its last use.
                    If LastCol = 0 Or LastCol = 1 Then
                        ACombo1.MaxLength = 50
                    ElseIf (LastCol = 5 And Users_Check(11) = True) Then
                        ACombo1.MaxLength = 30
                    ElseIf ((LastCol = 6 Or LastCol = 7) And Users_Check(11) = True) Then
                        ACombo1.MaxLength = 50
                    ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                        ACombo1.MaxLength = 50
                    ElseIf LastCol = 9 And Users_Check(11) = True Then
                        ACombo1.MaxLength = 10
                    End If
                    ACombo1.Size = DG.CurrentCell.Size
                    ' Left mirrors the cell's offset across the grid width. Example: DG.Width 800,
                    ' cell Left 100 and Width 120, and DG.Left 10 give 800 - 120 - 100 + 10 = 590.
                    ' Text1 and TDate use the same formula.
                    ACombo1.Left = DG.Width - Rec.Width - Rec.Left + DG.Left
                    ACombo1.Top = Rec.Top + DG.Top
                    ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                    ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                    ACombo1.Visible = True
                    ACombo1.Focus()
                End With
            ElseIf A = 2 Then
                With .CurrentCell
                    Rec = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    ' The code column 2 allows 20 characters, columns 3 and 15 allow 50, column 4
                    ' allows 30, and every other column allows 12.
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
                    Text1.Left = DG.Width - Rec.Width - Rec.Left + DG.Left
                    Text1.Top = Rec.Top + DG.Top
                    Text1.BackColor = DG.CurrentCell.Style.BackColor
                    Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                    Text1.Visible = True
                    Text1.Focus()
                End With
            ElseIf A = 3 Then
                With .CurrentCell
                    Rec = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    ' TDate gets no MaxLength; pEditGrid sets its value after this call.
                    TDate.Size = DG.CurrentCell.Size
                    TDate.Left = DG.Width - Rec.Width - Rec.Left + DG.Left
                    TDate.Top = Rec.Top + DG.Top
                    TDate.BackColor = DG.CurrentCell.Style.BackColor
                    TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                    TDate.Visible = True
                    TDate.Focus()
                End With
            End If
        End With
    End Sub
    ''' <summary>
    ''' Runs only when Users_CheckL(11) is set. tCode, tName and tGroup reach FrmALA6 through shared
    ''' fields set before it opens, and the dialog result stored in i decides how items are read.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = True Then
            Dim frmNew As New FrmALA6
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            i = frmNew.ShowDialog(Me)
            Dim n As Integer
            Dim Rw As DataGridViewRow
            ' A result of 6 (DialogResult.Yes) loads every Stock_A row marked SSelect = 'X',
            ' narrowed by SSP(1). A result of 1 (DialogResult.OK) loads the picker grid's selected
            ' rows by the number in their column 0. Any other result changes nothing.
            If i = 6 Then
                ' The Row argument is replaced by the current grid row, so filling always starts
                ' there.
                Row = DG.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For n = 1 To DS.Tables("Stock_A").Rows.Count
                    ' An empty stock cell takes Users_Stock; a stock already chosen on the row is
                    ' kept.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' DefType's text is converted to Boolean: True picks Type1 and Serial1,
                        ' False picks Type2 and Serial2.
                        If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                        ' The quantity defaults to 1 only when the cell is empty or zero, so a
                        ' quantity already entered is kept.
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                        ' A non-zero Users_ACC_T_VAT overrides the item's own VAT.
                        If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                        ' The unit price comes from Get_UPrice for the item, with SCode, the line
                        ' type, TSale, SolM and SMoney.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        ' Column 18 is filled from Read_Balance only when Users_CheckL(16) is set.
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NumType").ToString
                        ' In this layout column 9 is cell 7 times cell 8, rounded to Users_Digits.
                        ' For example, 3 and 12 give 36.
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then DG.Item(11, Row).Value = Users_ACC_T_VAT Else DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                        ' The price lookup passes Stock_A.Type1, because column 9 holds the
                        ' computed quantity in this layout.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        ' The balance is read with columns 5 and 6 and an empty type.
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString
                    ' Read_KG receives DS, the item's row index and column 9, which holds the type
                    ' in one layout and the computed quantity in the other.
                    DG.Item(20, Row).Value = Read_KG(DS, n - 1, DG.Item(9, Row).Value)
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    ' A new row is inserted after every item except the last and made current, so
                    ' the next item lands there and the rows below shift down.
                    If n < DS.Tables("Stock_A").Rows.Count Then
                        Row = Row + 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    ' DoEvents lets the grid repaint between items.
                    Application.DoEvents()
                Next
                ' DS.Clear empties every table in DS, including Stock_A.
                DS.Clear()
            ElseIf i = 1 Then
                ' i becomes a counter of processed selections. Comparing it with
                ' SelectedRows.Count prevents a row from being inserted after the last one.
                i = 0
                Row = DG.CurrentRow.Index
                For Each Rw In frmNew.DG.SelectedRows
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & Val(frmNew.DG.Item(0, Rw.Index).Value), "Stock_A", DS)
                    i = i + 1
                    ' A selection with no matching Stock_A row still counts in i but fills
                    ' nothing, so the current row waits for the next match.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                        DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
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
                            If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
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
                            If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                        End If
                        DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                        Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                        If i < frmNew.DG.SelectedRows.Count Then
                            Row = Row + 1
                            DG.Rows.Insert(Row)
                            DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        End If
                        Application.DoEvents()
                    End If
                    ' Clearing DS for each selection keeps Rows(0) pointing at the current item.
                    DS.Clear()
                Next
            End If
            ' The picker is disposed whatever its result.
            frmNew.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Opens an editor for cell (Col, Row). KeyCode Chr(0) opens it with the cell's current value;
    ''' any other character opens it empty and replays the key into it.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        ' Columns 18 and above are never edited; Activation_FrmAL6 fills them.
        If Col >= 18 Then Exit Sub
        ' Enter and Escape open no editor.
        If Not (Asc(KeyCode) = Keys.Enter) And Not (Asc(KeyCode) = Keys.Escape) Then
            If Asc(KeyCode) = 0 Then
                ' Lists are filled before Activation_Item shows ACombo1, and the cell value is
                ' copied in afterwards. Combo columns are 0 and 1 in both layouts. With
                ' Users_Check(11) they are also 5, 6, 7 and 9; without it, 5 and 6.
                If Col = 0 Then
                    Read_Stock(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 1 Then
                    Read_SGroup(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG.Item(Col, Row).Value
                ElseIf Col = 5 And Users_Check(11) = True Then
                    ' The serial choices are read for the row's item code in column 2.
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
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    Activation_Item(2)
                    Text1.Text = DG.Item(Col, Row).Value
                End If
                ' {End} moves the caret after the loaded text; date columns get no keystroke.
                If Col <> 16 And Col <> 17 Then
                    SendKeys.Send("{End}")
                End If
            Else
                If Col = 0 Then
                    Read_Stock(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = ""
                    ' The typed character is replayed through SendKeys, so it arrives in the
                    ' now-focused ACombo1 rather than in the grid.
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
                    ' Typing in a date column only opens TDate; the key itself is not replayed.
                    Activation_Item(3)
                    If DG.Item(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG.Item(Col, Row).Value
                    End If
                Else
                    ' Every remaining column opens Text1 empty, replays the key and moves the
                    ' caret to the end.
                    Activation_Item(2)
                    Text1.Text = ""
                    SendKeys.Send(SendKeyText(KeyCode))
                    SendKeys.Send("{End}")
                End If
            End If
        End If
    End Sub
End Class
