' Runs in-place editing for the grid DG. pEditGrid picks an editor from the cell's column, the key
' pressed and Users_Check(11), fills any combo list first, then calls Activation_Item to lay
' Text1, ACombo1 or TDate over the cell. PSetCellValue later writes the open editor's value back
' into the cell and hides the editor. Activation_Item sets bDoNotEdit, LastRow and LastCol when an
' editor opens, and PSetCellValue clears bDoNotEdit on commit. Activation_FrmAL6 opens FrmALE6 and
' writes the chosen items into consecutive grid rows, inserting rows as needed.
Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Commits whichever editor is visible to cell (Col, Row), checking Text1 first, then TDate,
    ''' then ACombo1. Numeric columns go through Val and Sum_Qty: columns 8 and 10 to 14 when
    ''' Users_Check(11) is on, and 7 to 14 when it is off. All other text, including every combo
    ''' value, goes to Check_Wafa.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) = True Then
                    ' Val reads the leading number and ignores the rest, so "12.5kg" stores 12.5
                    ' and an empty box stores 0.
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    If Col >= 7 And Col <= 14 And Users_Check(11) = False Then
                        .Item(Col, Row).Value = Val(Text1.Text)
                        Sum_Qty(Col, Row)
                    Else
                        Check_Wafa(Text1.Text, Col, Row)
                    End If
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                .Item(Col, Row).Value = Format(TDate.Value, "dd/MM/yyyy")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' Clears the flag that Activation_Item set when it opened the editor.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' Opens one editor over the current cell: A = 1 opens the combo ACombo1, 2 the text box Text1,
    ''' and 3 the date picker TDate. Any other value only records the cell. The display rectangle is
    ''' relative to DG, so DG.Left and DG.Top are added to place the editor in DG's container. The
    ''' editor copies the cell's size and colours before taking focus.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Dim BX As Rectangle
        bDoNotEdit = True
        ' LastRow and LastCol record the cell this editor was opened for.
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                BX = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            End With
            ' Combo length limits depend on the column and the layout. A column not listed here,
            ' such as 9 with Users_Check(11) off, keeps whatever MaxLength the previous open left.
            If LastCol = 0 Or LastCol = 1 Then
                ACombo1.MaxLength = 50
            Else
                If LastCol = 5 And Users_Check(11) = True Then
                    ACombo1.MaxLength = 30
                Else
                    If (LastCol = 6 Or LastCol = 7) And Users_Check(11) = True Then
                        ACombo1.MaxLength = 50
                    Else
                        If (LastCol = 5 Or LastCol = 6) And Users_Check(11) = False Then
                            ACombo1.MaxLength = 50
                        Else
                            If LastCol = 9 And Users_Check(11) = True Then
                                ACombo1.MaxLength = 10
                            End If
                        End If
                    End If
                End If
            End If
            ACombo1.Size = DG.CurrentCell.Size
            ACombo1.Left = BX.Left + DG.Left
            ACombo1.Top = BX.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        Else
            If A = 2 Then
                With DG.CurrentCell
                    BX = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                End With
                ' Text box limits are 20 characters for column 2, 50 for columns 3 and 15, 30 for
                ' column 4, and 12 for every other column, for example column 12.
                If LastCol = 2 Then
                    Text1.MaxLength = 20
                Else
                    If LastCol = 3 Or LastCol = 15 Then
                        Text1.MaxLength = 50
                    Else
                        If LastCol = 4 Then
                            Text1.MaxLength = 30
                        Else
                            Text1.MaxLength = 12
                        End If
                    End If
                End If
                Text1.Size = DG.CurrentCell.Size
                Text1.Left = BX.Left + DG.Left
                Text1.Top = BX.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            Else
                If A = 3 Then
                    With DG.CurrentCell
                        BX = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                    End With
                    ' The date picker gets no length limit, and pEditGrid sets its value after
                    ' this call returns.
                    TDate.Size = DG.CurrentCell.Size
                    TDate.Left = BX.Left + DG.Left
                    TDate.Top = BX.Top + DG.Top
                    TDate.BackColor = DG.CurrentCell.Style.BackColor
                    TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                    TDate.Visible = True
                    TDate.Focus()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lets the user pick items in FrmALE6 and copies them into DG starting at the current row,
    ''' which replaces the Row argument. ttCode, ttName and ttGroup reach the dialog only through
    ''' the fields tCode, tName and tGroup, so they are set before ShowDialog. Nothing happens
    ''' unless Users_CheckL(11) is set.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) = True Then
            Dim ThisForm As New FrmALE6
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            ' ShowDialog returns a DialogResult. 6 is Yes, handled as a batch of rows marked in
            ' Stock_A, and 1 is OK, handled as the rows selected in the dialog's own grid. Any
            ' other result writes nothing. The shared variable i holds the result and is later
            ' reused as a counter.
            i = ThisForm.ShowDialog(Me)
            If i = 6 Then
                Row = DG.CurrentRow.Index
                ' Rows flagged SSelect = 'X' are read in Code order, with SSP(1) appended to the
                ' filter.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For Idx As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    ' An empty stock cell takes Users_Stock, so a stock already typed on the row
                    ' is kept.
                    If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                    DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("SGroup").ToString
                    DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Code").ToString
                    DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The If converts DefType's text to Boolean: a true value picks Type1 and
                        ' Serial1, otherwise Type2 and Serial2.
                        If DS.Tables("Stock_A").Rows(Idx - 1).Item("DefType").ToString Then
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Type1").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Serial1").ToString
                        Else
                            DG.Item(9, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Type2").ToString
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Serial2").ToString
                        End If
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Mensure").ToString
                        DG.Item(7, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Color").ToString
                        ' A quantity already entered is kept, and a blank or zero one becomes 1.
                        If Val(DG.Item(8, Row).Value) = 0 Then DG.Item(8, Row).Value = 1
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("NH").ToString
                        ' A nonzero Users_ACC_T_VAT overrides the item's own VAT value.
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("VAT").ToString
                        End If
                        ' The price lookup uses the type just chosen in column 9, together with
                        ' SCode, TSale, SolM and SMoney from the form.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DG.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(6, Row).Value, DG.Item(7, Row).Value, DG.Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(Idx - 1).Item("DefType").ToString Then
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Serial1").ToString
                        Else
                            DG.Item(4, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Serial2").ToString
                        End If
                        DG.Item(5, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Mensure").ToString
                        DG.Item(6, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("Color").ToString
                        ' In this layout column 7 defaults to 1. Column 9 becomes column 7 times
                        ' column 8 (NumType), rounded to Users_Digits places, so 3 × 2.5 with 2
                        ' digits gives 7.5, and 0.999 becomes 1.
                        If Val(DG.Item(7, Row).Value) = 0 Then DG.Item(7, Row).Value = 1
                        DG.Item(8, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("NumType").ToString
                        DG.Item(9, Row).Value = Math.Round(Val(DG.Item(7, Row).Value) * Val(DG.Item(8, Row).Value), Users_Digits)
                        DG.Item(10, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            DG.Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("VAT").ToString
                        End If
                        ' Here the price lookup always uses Type1, because DefType only chooses
                        ' the serial in this layout.
                        DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(Idx - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(Idx - 1).Item("NameE").ToString
                    ' Read_KG receives the source row index and the value now in column 9.
                    DG.Item(20, Row).Value = Read_KG(DS, Idx - 1, DG.Item(9, Row).Value)
                    ' Sum_Qty runs once per row, with the grid's current column, after all of the
                    ' row's cells are set.
                    Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                    '-------------------------------------------------------
                    If Idx < DS.Tables("Stock_A").Rows.Count Then
                        ' A new row is inserted below only while more records remain, and the
                        ' current cell moves onto it. As a result, n records fill n consecutive
                        ' rows and push existing rows down; three records from row 4 fill rows 4,
                        ' 5 and 6 with two inserts. DoEvents lets the grid repaint between rows.
                        Row += 1
                        DG.Rows.Insert(Row)
                        DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                    End If
                    '-------------------------------------------------------
                    Application.DoEvents()
                Next
                DS.Clear()
            Else

                ' For OK, each row selected in the dialog's grid is looked up by the Number in its
                ' column 0. The first result row is then copied the same way as the batch above.
                If i = 1 Then
                    ' i restarts at 0 and counts the selected rows handled, including those whose
                    ' lookup finds nothing.
                    i = 0
                    Row = DG.CurrentRow.Index
                    '-------------------------------------------------------
                    For Each SelectedRowG As DataGridViewRow In ThisForm.DG.SelectedRows
                        '----------------------------------
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & ThisForm.DG.Item(0, SelectedRowG.Index).Value, "Stock_A", DS)

                        i += 1
                        ' A selected row with no matching record writes nothing and inserts no
                        ' row.
                        If DS.Tables("Stock_A").Rows.Count > 0 Then

                            If DG.Item(0, Row).Value = "" Then DG.Item(0, Row).Value = Users_Stock
                            '-------------------------------------------------------
                            DG.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            DG.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            DG.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            '-------------------------------------------------------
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
                                If Users_ACC_T_VAT <> 0 Then
                                    DG.Item(11, Row).Value = Users_ACC_T_VAT
                                Else
                                    DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                                End If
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
                                If Users_ACC_T_VAT <> 0 Then
                                    DG.Item(11, Row).Value = Users_ACC_T_VAT
                                Else
                                    DG.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                                End If
                                DG.Item(12, Row).Value = Get_UPrice(DG.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                                If Users_CheckL(16) = True Then DG.Item(18, Row).Value = Read_Balance(DG.Item(2, Row).Value, DG.Item(0, Row).Value, DG.Item(5, Row).Value, DG.Item(6, Row).Value, "", Pay.Text)
                            End If
                            '-------------------------------------------------------
                            DG.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                            DG.Item(20, Row).Value = Read_KG(DS, 0, DG.Item(9, Row).Value)
                            Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                            '-------------------------------------------------------
                            If i < ThisForm.DG.SelectedRows.Count Then
                                ' A row is inserted only while i is below the selection count, so
                                ' the last selected item leaves no blank row after it. If that
                                ' last lookup finds nothing, the row inserted for it stays empty.
                                Row += 1
                                DG.Rows.Insert(Row)
                                DG.CurrentCell = DG.Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                            End If
                            '-------------------------------------------------------
                            Application.DoEvents()
                        End If
                        ' Clearing here means each lookup starts with an empty "Stock_A".
                        DS.Clear()
                        '----------------------------------
                    Next
                End If

            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is released here
            ' once its grid has been read.
            ThisForm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' Opens the editor for cell (Col, Row) in answer to a key. Columns 18 and above never open
    ''' one, and neither do codes 13 and 27 (carriage return and escape). Each combo column loads
    ''' its list before Activation_Item shows the combo, and the editor's text is set only after it
    ''' opens.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Col < 18 Then
            If (Asc(KeyCode) <> 13) And (Asc(KeyCode) <> 27) Then
                ' Code 0 (F2) opens the editor preloaded with the cell's current value. Any other key
                ' opens an empty editor and replays the key into it.
                If Asc(KeyCode) = 0 Then
                    ' Choice of editor by column: 0 opens the stock list and 1 the group list.
                    ' With Users_Check(11) on, 5 lists serials for the row's code, 6 Mensure, 7
                    ' Color and 9 types for the code; with it off, 5 lists Mensure and 6 Color
                    ' from Stock_B. Columns 16 and 17 open the date picker, and anything else
                    ' opens the text box.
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
                        ' An empty date cell opens at SDate's date; otherwise Cell_Date turns the
                        ' stored text back into a date.
                        If DG.Item(Col, Row).Value = "" Then
                            TDate.Value = SDate.Value
                        Else
                            TDate.Value = Cell_Date(DG.Item(Col, Row).Value)
                        End If
                    Else
                        Activation_Item(2)
                        Text1.Text = DG.Item(Col, Row).Value
                    End If
                    ' End moves the caret after the loaded text, and date cells skip it.
                    If Col <> 16 And Col <> 17 Then SendKeys.Send("{End}")
                Else
                    ' In this branch, combo and text editors open empty and the pressed key is
                    ' replayed through SendKeyText so it becomes the first character typed. The
                    ' date columns open the picker without passing the key on.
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
                            TDate.Value = Cell_Date(DG.Item(Col, Row).Value)
                        End If
                    Else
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
