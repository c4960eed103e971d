' Handles in-place editing of the item grid DG and the adding of items picked in a lookup dialog.
' pEditGrid reacts to a key on a cell, loading a choice list where needed, and calls
' Activation_Item. Activation_Item sets bDoNotEdit, records LastRow and LastCol, and lays a combo
' box, text box or date picker over the cell. PSetCellValue later writes whichever editor is
' visible back into the cell, hides it and clears bDoNotEdit. Activation_FrmAL6 opens FrmALA6 and
' copies each chosen item into consecutive rows, inserting rows as it goes. Users_Check(11)
' selects between two column layouts throughout.
Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only the first visible editor is committed, checked in the order Text1, TDate, ACombo1.
    ''' Numeric columns (8 and 10 to 14 in the first layout, 7 to 14 in the other) receive Val of
    ''' the text and then call Sum_Qty for that cell. All other text or combo entries go through
    ''' Check_Wafa instead.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible Then
                If (Col = 8 Or (Col >= 10 And Col <= 14)) And Users_Check(11) Then
                    ' Val reads the leading number and ignores the rest: "12.5kg" stores 12.5, and
                    ' empty text stores 0.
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
            ElseIf TDate.Visible Then
                ' Dates are stored as yyyy/MM/dd text, the same format Ref writes when loading
                ' rows.
                .Item(Col, Row).Value = Format(Me.TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' This ends the edit state that Activation_Item began by setting bDoNotEdit.
            bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' A selects the editor: 1 is the combo box, 2 the text box and 3 the date picker. Any other
    ''' value only sets bDoNotEdit and records LastRow and LastCol. The editor takes focus, so keys
    ''' that pEditGrid sends afterwards land in it.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                Dim itemrec As System.Drawing.Rectangle = _
                DG.GetCellDisplayRectangle(.ColumnIndex, _
                    .RowIndex, True)
                ' A column not listed here keeps the combo limit left by the previous activation.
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
                ' The left edge is mirrored within the grid as DG.Left + DG.Width - itemrec.Right.
                ' Example: DG.Left 10, DG.Width 800 and a cell at Left 100 with Width 120 give 10
                ' + 800 - 120 - 100 = 590.
                ACombo1.Left = DG.Width - itemrec.Width - itemrec.Left + DG.Left
                ' The cell rectangle is relative to DG, so DG's own offset is added.
                ACombo1.Top = itemrec.Top + DG.Top
                ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With

        ElseIf A = 2 Then
            With DG.CurrentCell
                Dim itemrec As System.Drawing.Rectangle = _
                DG.GetCellDisplayRectangle(.ColumnIndex, _
                    .RowIndex, True)
                ' Limits are 20 for the code, 50 for name and note, 30 for column 4, and 12 for
                ' every other column, including the numeric ones.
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
                Text1.Left = DG.Width - itemrec.Width - itemrec.Left + DG.Left
                Text1.Top = itemrec.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With

        ElseIf A = 3 Then
            With DG.CurrentCell
                Dim itemrec As System.Drawing.Rectangle = _
                DG.GetCellDisplayRectangle(.ColumnIndex, _
                    .RowIndex, True)
                Me.TDate.Size = DG.CurrentCell.Size
                Me.TDate.Left = DG.Width - itemrec.Width - itemrec.Left + DG.Left
                Me.TDate.Top = itemrec.Top + DG.Top
                Me.TDate.BackColor = DG.CurrentCell.Style.BackColor
                Me.TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                Me.TDate.Visible = True
                TDate.Focus()
            End With
        End If
    End Sub
    ''' <summary>
    ''' This runs only when Users_CheckL(11) is true. The lookup values reach FrmALA6 through the
    ''' shared tCode, tName and tGroup, and the dialog result goes into the shared i. A result of 6
    ''' (DialogResult.Yes) loads every Stock_A item marked SSelect = 'X' under the extra SSP(1)
    ''' condition. A result of 1 (DialogResult.OK) loads the rows selected in the dialog's grid. Any
    ''' other result changes nothing.
    ''' </summary>
    Private Sub Activation_FrmAL6(ByVal ttCode As String, ByVal ttName As String, ByVal ttGroup As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(11) Then

            Dim FrmSTT As New FrmALA6
            tCode = ttCode
            tName = ttName
            tGroup = ttGroup
            i = FrmSTT.ShowDialog(Me)
            If i = 6 Then
                Row = DG.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [SSelect] = 'X'" & SSP(1) & " Order By [Code]", "Stock_A", DS)
                For n As Integer = 1 To DS.Tables("Stock_A").Rows.Count
                    With DG
                        ' An empty stock cell defaults to Users_Stock; a stock already chosen on
                        ' the row is kept.
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameA").ToString
                        If Users_Check(11) Then
                            ' DefType is read as a Boolean from its text: true takes Type1 and
                            ' Serial1, false takes Type2 and Serial2.
                            If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                            ' An existing quantity is kept; only an empty or zero one becomes 1.
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                            ' A non-zero Users_ACC_T_VAT overrides the item's own VAT.
                            If Not Users_ACC_T_VAT = 0 Then
                                .Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                .Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                            End If
                            ' The price reads SCode, TSale, SolM and SMoney as they are at this
                            ' moment, together with the code and the type in column 9.
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                        Else
                            If DS.Tables("Stock_A").Rows(n - 1).Item("DefType").ToString Then
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial1").ToString
                            Else
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Serial2").ToString
                            End If
                            .Item(5, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Mensure").ToString
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("Color").ToString
                            If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NumType").ToString
                            ' Example: a count of 3 with NumType 12 gives 36; 2.5 with 0.333 and
                            ' Users_Digits 2 gives 0.83.
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NH").ToString
                            If Not Users_ACC_T_VAT = 0 Then
                                .Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                .Item(11, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("VAT").ToString
                            End If
                            ' In this layout the price uses the record's Type1, not a grid cell.
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(n - 1).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)

                        End If
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(n - 1).Item("NameE").ToString
                        ' Column 9 holds the type in the first layout but the computed quantity in
                        ' the other.
                        .Item(20, Row).Value = Read_KG(DS, n - 1, .Item(9, Row).Value)
                        Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                        ' A row is inserted below only while records remain, so the last item
                        ' leaves no blank row. Moving CurrentCell keeps its column, and with it
                        ' the column passed to Sum_Qty.
                        If n < DS.Tables("Stock_A").Rows.Count Then
                            Row += 1
                            .Rows.Insert(Row)
                            .CurrentCell = .Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                        End If
                        ' DoEvents lets the grid repaint between items.
                        System.Windows.Forms.Application.DoEvents()
                    End With
                Next
                DS.Clear()
            ElseIf i = 1 Then
                ' i is reused to count processed selections; comparing it with SelectedRows.Count
                ' decides whether another row is inserted.
                i = 0
                Row = DG.CurrentRow.Index
                Dim bRowPending As Boolean = False
                Dim itm As System.Windows.Forms.DataGridViewRow
                For Each itm In FrmSTT.DG.SelectedRows
                    ' Each selection is looked up by the Number in column 0 of the dialog's row;
                    ' Val turns an empty value into 0.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & Val(FrmSTT.DG.Item(0, itm.Index).Value), "Stock_A", DS)
                    i += 1
                    ' A selection with no record is still counted in i. A row inserted for it
                    ' stays empty until a later found record fills it.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        With DG
                            ' Filling the row clears the pending mark set when the row was
                            ' inserted.
                            bRowPending = False
                            If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                            .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                            .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                            If Users_Check(11) Then
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                                .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                                If Not Users_ACC_T_VAT = 0 Then
                                    .Item(11, Row).Value = Users_ACC_T_VAT
                                Else
                                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                                End If
                                .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                                If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                            Else
                                If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                                Else
                                    .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                                End If
                                .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                                .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                                If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                                .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                                .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                                .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                                If Not Users_ACC_T_VAT = 0 Then
                                    .Item(11, Row).Value = Users_ACC_T_VAT
                                Else
                                    .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                                End If
                                .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                                If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                            End If
                            .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                            .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                            Sum_Qty(DG.CurrentCell.ColumnIndex, Row)
                            If i < FrmSTT.DG.SelectedRows.Count Then
                                Row += 1
                                .Rows.Insert(Row)
                                .CurrentCell = .Rows(Row).Cells(DG.CurrentCell.ColumnIndex)
                                bRowPending = True
                            End If
                            System.Windows.Forms.Application.DoEvents()
                        End With
                    End If
                    ' Clearing after each lookup means Rows(0) on the next pass can only come from
                    ' that lookup.
                    DS.Clear()
                Next
                ' A row inserted ahead of selections that had no record is removed again.
                If bRowPending Then DG.Rows.RemoveAt(Row)
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after its grid has been read.
            FrmSTT.Dispose()
        End If
    End Sub
    ''' <summary>
    ''' Columns 18 and above are never edited here, and Enter (13) and Escape (27) open nothing.
    ''' Where a branch has a choice list, it loads the list first, then shows the editor, then sets
    ''' its text.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Col >= 18 Then Exit Sub
        If Asc(KeyCode) = 13 Or Asc(KeyCode) = 27 Then Exit Sub
        ' Code 0 (F2) opens the editor on the cell's current value. Any other character
        ' opens it empty and replays that character into it.
        If Asc(KeyCode) = 0 Then
            If Col = 0 Then
                Read_Stock(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG.Item(Col, Row).Value
            ElseIf Col = 1 Then
                Read_SGroup(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG.Item(Col, Row).Value
            ElseIf Col = 5 And Users_Check(11) Then
                ' Serials, and types below, are listed for the item code in column 2 of the same
                ' row.
                Read_Serial(ACombo1, DG.Item(2, Row).Value)
                Activation_Item(1)
                ACombo1.Text = DG.Item(Col, Row).Value
            ElseIf Col = 6 And Users_Check(11) Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = DG.Item(Col, Row).Value
            ElseIf Col = 7 And Users_Check(11) Then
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
            ElseIf Col = 9 And Users_Check(11) Then
                Read_Type(ACombo1, DG.Item(2, Row).Value)
                Activation_Item(1)
                ACombo1.Text = DG.Item(Col, Row).Value
            ElseIf (Col = 16 Or Col = 17) Then
                Activation_Item(3)
                ' An empty date cell starts the picker from SDate. A date text that cannot convert
                ' is skipped, and the picker keeps its previous value.
                If DG.Item(Col, Row).Value = "" Then
                    TDate.Value = SDate.Value
                Else
                    TDate.Value = DG.Item(Col, Row).Value
                End If
            Else
                ' Every column not listed above, such as 2, 3, 4, 15 and the numeric ones, uses
                ' the text box.
                Activation_Item(2)
                Text1.Text = DG.Item(Col, Row).Value
            End If
            ' {End} puts the caret after the loaded value; the date picker is left untouched.
            If Col <> 16 And Col <> 17 Then SendKeys.Send("{End}")
        Else
            If Col = 0 Then
                Read_Stock(ACombo1)
                Activation_Item(1)
                ACombo1.Text = ""
                ' SendKeys.Send does not wait, so the replayed key reaches the editor already
                ' shown and focused once this handler returns.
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
                ' Any other character on column 4 is written straight into the box instead of
                ' being sent, with the caret placed after it.
                Text1.Text = KeyCode
                Text1.SelectionStart = Text1.Text.Length
            ElseIf Col = 5 And Users_Check(11) Then
                Read_Serial(ACombo1, DG.Item(2, Row).Value)
                Activation_Item(1)
                ACombo1.Text = ""
                SendKeys.Send(SendKeyText(KeyCode))
            ElseIf Col = 6 And Users_Check(11) Then
                Read_Text(ACombo1, "Stock_B", "Mensure")
                Activation_Item(1)
                ACombo1.Text = ""
                SendKeys.Send(SendKeyText(KeyCode))
            ElseIf Col = 7 And Users_Check(11) Then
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
            ElseIf Col = 9 And Users_Check(11) Then
                Read_Type(ACombo1, DG.Item(2, Row).Value)
                Activation_Item(1)
                ACombo1.Text = ""
                SendKeys.Send(SendKeyText(KeyCode))
            ElseIf (Col = 16 Or Col = 17) Then
                Activation_Item(3)
                If DG.Item(Col, Row).Value = "" Then
                    TDate.Value = SDate.Value
                Else
                    TDate.Value = DG.Item(Col, Row).Value
                End If
            Else
                Activation_Item(2)
                Text1.Text = ""
                SendKeys.Send(SendKeyText(KeyCode))
                SendKeys.Send("{End}")
            End If
        End If
    End Sub
End Class
