Public Class FrmQMA2
    ''' <summary>
    ''' SNoInv holds the voucher kind of the row being saved, seeded from tNoInv at load and
    ''' overwritten by each save. DS is one DataSet reused by every lookup, save and print, which is
    ''' why each user clears it afterwards. i serves in turn as a dialog result, as the column index
    ''' while searching for the next visible column, and as the voucher number returned by
    ''' Read_NumB_ACC_D. bDoNotEdit is True while a floating editor is open.
    ''' </summary>
    Dim SNoInv As String, DS As New DataSet, Send As Boolean, Ok As Boolean, NumRec As Integer, i As Integer, bDoNotEdit As Boolean = False
    ''' <summary>
    ''' LastCol and LastRow record the cell an editor was opened on; the commit always writes there,
    ''' even if the grid's current cell has moved since. NumB carries the voucher number of the
    ''' header being written.
    ''' </summary>
    Dim LastCol As Integer, LastRow As Integer, NumB As Integer

    ''' <summary>
    ''' Stretches the form to fill the main window and moves or grows the controls by however much
    ''' the form grew, so the layout keeps its designed margins.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Me.Top = 20 : Me.Left = 20
        ' H and W keep the designed size so that after resizing they hold the growth; e.g. a form
        ' designed 600 high under a main form 900 high becomes 860, so H is 260 and every
        ' bottom-anchored control moves down 260.
        Dim H As Integer = Me.Height, W As Integer = Me.Width
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        H = Me.Height - H
        W = Me.Width - W

        ' The grid takes all of the growth in both directions; the totals and buttons below shift
        ' by the same amounts so they stay under its bottom edge.
        DG.Width = DG.Width + W
        DG.Height = DG.Height + H

        TotalIn.Top = TotalIn.Top + H
        TotalOut.Top = TotalOut.Top + H

        TotalIn.Left = TotalIn.Left + W
        TotalOut.Left = TotalOut.Left + W

        CmdPrint.Top = CmdPrint.Top + H
        CmdNew.Top = CmdNew.Top + H
        CmdExit.Top = CmdExit.Top + H

        CmdPrint.Left = CmdPrint.Left + W
        CmdNew.Left = CmdNew.Left + W
    End Sub

    ''' <summary>
    ''' Colours the grid's current row, not a passed row, from its invoice type in column 16. The
    ''' four ordinary types keep the alternation DG_CellFormatting sets up (even rows the grid
    ''' default, odd rows white), and the two types starting with مر. turn the row red. Any other
    ''' value, including an empty cell, leaves the row's colour as it was.
    ''' </summary>
    Private Sub Color_DG()
        Select Case DG(16, DG.CurrentCell.RowIndex).Value
            Case "مبيعات", "إدخال", "إخراج", "نقاط البيع"
                If DG.CurrentRow.Index Mod 2 = 0 Then
                    DG.CurrentRow.DefaultCellStyle.BackColor = DG.DefaultCellStyle.BackColor
                Else
                    DG.CurrentRow.DefaultCellStyle.BackColor = Color.White
                End If
            Case "مر.مبيعات", "مر.إخراج"
                DG.CurrentRow.DefaultCellStyle.BackColor = Color.Red
        End Select
    End Sub

    ''' <summary>
    ''' Sets fixed widths for the entry columns and lets column 9 take whatever width remains, so
    ''' when Auto_Size later widens the grid the extra space goes to column 9. Column 12, which
    ''' receives the currency's RMoney, is hidden here.
    ''' </summary>
    Private Sub DG_Size()
        With DG
            .Columns(0).Width = 90
            .Columns(1).Width = 70
            .Columns(2).Width = 150
            .Columns(3).Width = 70

            .Columns(4).Width = 70
            .Columns(5).Width = 70
            .Columns(6).Width = 100
            .Columns(7).Width = 55
            .Columns(8).Width = 80

            .Columns(10).Width = 80
            .Columns(11).Width = 100

            .Columns(12).Visible = False
            .Columns(9).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub

    ''' <summary>
    ''' Empties the grid by removing row 0 once for each row that existed when the loop started,
    ''' then adds 100 rows to whatever remains and reapplies the column widths.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim J As Integer
        With DG
            For J = 0 To .RowCount - 1
                DG.Rows.RemoveAt(0)
            Next
            ' With the old rows gone this gives 100 blank rows; SumNumbers numbers their headers
            ' afterwards.
            .RowCount = .RowCount + 100
            DG_Size()
        End With
    End Sub

    ''' <summary>
    ''' Turns the text committed to a cell into grid values: columns 1, 2, 3 and 6 are looked up in
    ''' the database and can fill several columns at once, column 8 is checked against the row's
    ''' type, and anything else is written as typed.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            ' Contains-match on account code: exactly one hit fills code, name and the account's
            ' Number (column 14); zero or several hits hand the typed text to the account picker
            ' instead. An empty text skips every lookup and falls through to the final Else, which
            ' clears the cell.
            If Col = 1 And TextValue <> "" Then
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] like '%" & SqlText(TextValue) & "%'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count = 1 Then
                    .Item(1, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
                    .Item(2, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                    .Item(14, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                Else
                    ' DS is cleared before the picker opens so nothing from this search is left in
                    ' the shared table.
                    DS.Clear() : Activation_FrmAL2(TextValue, "", Row)
                End If
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] like '%" & SqlText(TextValue) & "%'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count = 1 Then
                    .Item(1, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Code").ToString
                    .Item(2, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Name").ToString
                    .Item(14, Row).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                Else
                    DS.Clear() : Activation_FrmAL2("", TextValue, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" Then
                ' Only invoices whose number contains the text, that still owe money (SolPay below
                ' SolNet) and whose CodeInv is at most 2 or exactly 8 are offered.
                Read_To_DataSet("SELECT * FROM [Stock_F] Where [NumInv] like '%" & SqlText(TextValue) & "%' And [SolPay] < [SolNet] And ([CodeInv] <= 2 Or [CodeInv] = 8)", "Stock_F", DS)
                If DS.Tables("Stock_F").Rows.Count = 1 Then
                    .Item(1, Row).Value = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString

                    .Item(4, Row).Value = DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString
                    ' Column 5 starts as the outstanding balance: SolNet 1000 with SolPay 250
                    ' gives 750, rounded to Users_Digits places.
                    .Item(5, Row).Value = Math.Round(Val(DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString) - Val(DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString), Users_Digits)
                    .Item(6, Row).Value = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString

                    ' A newly filled row defaults to Cash and to the note دفعة كاملة;
                    ' PSetCellValue rewrites the note whenever the amount in column 5 is changed.
                    .Item(8, Row).Value = "Cash"
                    .Item(10, Row).Value = Format(CDate(DS.Tables("Stock_F").Rows(0).Item("Date").ToString), "yyyy/MM/dd")
                    .Item(11, Row).Value = "دفعة كاملة"
                    .Item(12, Row).Value = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString

                    .Item(14, Row).Value = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
                    .Item(15, Row).Value = DS.Tables("Stock_F").Rows(0).Item("Number").ToString
                    .Item(16, Row).Value = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
                    ' Column 17 freezes the outstanding balance as the upper limit that
                    ' PSetCellValue checks later amount edits against; column 18 starts False.
                    .Item(17, Row).Value = .Item(5, Row).Value
                    .Item(18, Row).Value = False
                    ' Totals are recalculated and the row recoloured from the invoice type just
                    ' written to column 16.
                    SumNumbers()
                    Color_DG()
                Else
                    ' Clearing DS first matters because Activation_FrmSL1 reloads the chosen
                    ' invoice into the same table and reads Rows(0).
                    DS.Clear()
                    Activation_FrmSL1(.Item(1, Row).Value, .Item(2, Row).Value, TextValue, Row)
                End If
                DS.Clear()
            ElseIf Col = 6 And TextValue <> "" Then
                ' The currency is matched exactly rather than by contains; any match copies the
                ' first row's currency, rate and RMoney, and no match leaves the row unchanged.
                Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SqlText(TextValue) & "'", "ACC_Y", DS)
                If DS.Tables("ACC_Y").Rows.Count > 0 Then
                    .Item(6, Row).Value = DS.Tables("ACC_Y").Rows(0).Item("Money").ToString
                    .Item(7, Row).Value = DS.Tables("ACC_Y").Rows(0).Item("SolM").ToString
                    .Item(12, Row).Value = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                    SumNumbers()
                End If
                DS.Clear()
            ElseIf Col = 8 And (.Item(16, Row).Value = "إخراج" Or .Item(16, Row).Value = "مر.إخراج") Then
                .Item(8, Row).Value = "Cash"
                SumNumbers()
            ElseIf Col = 8 And TextValue <> "" And (TextValue = " Cheques" Or TextValue = "Cash" Or TextValue = "Bank") Then
                .Item(8, Row).Value = TextValue
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub

    ''' <summary>
    ''' Commits whichever floating editor is visible into the cell at Col and Row, which callers
    ''' pass as LastCol and LastRow. Amounts and rates are checked here; other text goes through
    ''' Check_Wafa.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible Then
                If Col = 5 Then
                    ' A zero or missing rate becomes 1 so the conversions below never divide by
                    ' zero.
                    If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                    ' Users_Check(33) chooses whether the rate multiplies or divides the amount,
                    ' the same choice SumNumbers makes. An amount is kept only if its converted
                    ' value does not exceed column 17; e.g. with column 17 at 750 and rate 1,
                    ' typing 500 stores 500 with the note دفعة جزئية, 750 stores دفعة كاملة, and
                    ' 800 is dropped, so the cell keeps its old value.
                    If Users_Check(33) Then
                        If Math.Round(Val(Text1.Text) * Val(.Item(7, Row).Value), Users_Digits) <= Val(.Item(17, Row).Value) Then
                            .Item(Col, Row).Value = Val(Text1.Text)
                            If Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits) = Val(.Item(17, Row).Value) Then
                                .Item(11, Row).Value = "دفعة كاملة"
                            Else
                                .Item(11, Row).Value = "دفعة جزئية"
                            End If
                        End If
                    Else
                        ' Division case: with rate 2 and column 17 at 750, typing 1500 converts to
                        ' 750 and is kept with the full-payment note, while 1600 converts to 800
                        ' and is dropped.
                        If Math.Round(Val(Text1.Text) / Val(.Item(7, Row).Value), Users_Digits) <= Val(.Item(17, Row).Value) Then
                            .Item(Col, Row).Value = Val(Text1.Text)
                            If Math.Round(Val(.Item(5, Row).Value) / Val(.Item(7, Row).Value), Users_Digits) = Val(.Item(17, Row).Value) Then
                                .Item(11, Row).Value = "دفعة كاملة"
                            Else
                                .Item(11, Row).Value = "دفعة جزئية"
                            End If
                        End If
                    End If
                    SumNumbers()
                ElseIf Col = 7 Then
                    ' A rate is taken only when a currency is already set in column 6 and the
                    ' typed number is not zero.
                    If .Item(6, Row).Value <> "" And Val(Text1.Text) <> 0 Then
                        .Item(Col, Row).Value = Val(Text1.Text)
                        SumNumbers()
                    End If
                Else
                    ' All remaining text columns go through Check_Wafa, so lookups run at commit
                    ' time.
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                ' The editor is hidden whether or not the value was accepted.
                Text1.Visible = False
            ElseIf TDate.Visible Then
                ' Dates are stored as yyyy/MM/dd text, which SaveRec later turns back into a date
                ' with CDate.
                .Item(Col, Row).Value = Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' Cleared last so DG_CellClick stops committing once nothing is open; when no editor
            ' was visible, this is the method's only effect.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' Opens one floating editor over the current cell: 1 is the combo box, 2 the text box, 3 the
    ''' date picker. Any other value only records the cell and sets bDoNotEdit.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        ' The cell is recorded before anything else so the later commit targets it, even if the
        ' user moves in between.
        LastRow = DG.CurrentCell.RowIndex : LastCol = DG.CurrentCell.ColumnIndex
        Dim Rec As DataGridViewCell
        If A = 1 Then
            Rec = DG.CurrentCell
            Dim CellR As Rectangle = DG.GetCellDisplayRectangle(Rec.ColumnIndex, Rec.RowIndex, True)
            ' Columns other than 6 and 8 keep whatever MaxLength the combo had before.
            If LastCol = 6 Then
                ACombo1.MaxLength = 25
            ElseIf LastCol = 8 Then
                ACombo1.MaxLength = 20
            End If
            ACombo1.Size = DG.CurrentCell.Size
            ' The left edge is mirrored across the grid width: with the grid 1000 wide and the
            ' cell at Left 100 and Width 150, the editor goes to 750 plus the grid's Left. Size
            ' and colours are copied from the cell so the editor covers it.
            ACombo1.Left = DG.Width - CellR.Width - CellR.Left + DG.Left
            ACombo1.Top = CellR.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            Rec = DG.CurrentCell
            Dim CellR As Rectangle = DG.GetCellDisplayRectangle(Rec.ColumnIndex, Rec.RowIndex, True)
            ' Text length limits depend on the column: 9 for a code, 50 for a name, 15 for an
            ' invoice number, 255 for columns 9 and 11, and 12 for everything else, including
            ' amounts and rates.
            If LastCol = 1 Then
                Text1.MaxLength = 9
            ElseIf LastCol = 2 Then
                Text1.MaxLength = 50
            ElseIf LastCol = 3 Then
                Text1.MaxLength = 15
            ElseIf LastCol = 9 Or LastCol = 11 Then
                Text1.MaxLength = 255
            Else
                Text1.MaxLength = 12
            End If
            Text1.Size = DG.CurrentCell.Size
            Text1.Left = DG.Width - CellR.Width - CellR.Left + DG.Left
            Text1.Top = CellR.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
        ElseIf A = 3 Then
            Rec = DG.CurrentCell
            Dim CellR As Rectangle = DG.GetCellDisplayRectangle(Rec.ColumnIndex, Rec.RowIndex, True)
            TDate.Size = DG.CurrentCell.Size
            TDate.Left = DG.Width - CellR.Width - CellR.Left + DG.Left
            TDate.Top = CellR.Top + DG.Top
            TDate.BackColor = DG.CurrentCell.Style.BackColor
            TDate.ForeColor = DG.CurrentCell.Style.ForeColor
            TDate.Visible = True
            TDate.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Opens the account picker, seeded through the shared tCode and tName, when Users_EmpChk(11)
    ''' allows. A result of 6 (Yes) or 1 (OK) copies code, name and the picker's column 0 into
    ''' columns 1, 2 and 14 of the given row.
    ''' </summary>
    Private Sub Activation_FrmAL2(ByVal ttCode As String, ByVal ttName As String, ByVal Row As Integer)
        On Error Resume Next
        ' Without Users_EmpChk(11) nothing opens, so an unmatched code or name leaves the row as
        ' it was.
        If Users_EmpChk(11) = False Then Exit Sub
        Dim Frm As New FrmALA2
        tCode = ttCode : tName = ttName
        ' The dialog result lands in the shared field i, which other routines also overwrite.
        i = Frm.ShowDialog(Me)
        If i = 6 Or i = 1 Then
            DG.Item(1, Row).Value = Frm.DG.Item(1, Frm.DG.CurrentRow.Index).Value
            DG.Item(2, Row).Value = Frm.DG.Item(2, Frm.DG.CurrentRow.Index).Value
            DG.Item(14, Row).Value = Frm.DG.Item(0, Frm.DG.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' Opens the invoice picker, seeded through tCode, tName and gStr. On Yes or OK the chosen
    ''' invoice is reloaded from Stock_F by its Number and fills the given row the same way
    ''' Check_Wafa does.
    ''' </summary>
    Private Sub Activation_FrmSL1(ByVal ttCode As String, ByVal ttName As String, ByVal ttNumInv As String, ByVal Row As Integer)
        On Error Resume Next
        Dim Frm As New FrmSLA1
        ' gStr carries the typed invoice text to the picker alongside the row's code and name.
        tCode = ttCode : tName = ttName : gStr = ttNumInv
        i = Frm.ShowDialog(Me)
        If i = 6 Or i = 1 Then
            With DG
                ' The picker's column 0 holds the invoice Number, used here as the key to reload
                ' the full invoice.
                Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & Frm.DG.Item(0, Frm.DG.CurrentRow.Index).Value, "Stock_F", DS)
                .Item(1, Row).Value = DS.Tables("Stock_F").Rows(0).Item("Code").ToString
                .Item(2, Row).Value = DS.Tables("Stock_F").Rows(0).Item("Name").ToString
                .Item(3, Row).Value = DS.Tables("Stock_F").Rows(0).Item("NumInv").ToString
                .Item(4, Row).Value = DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString
                .Item(5, Row).Value = Math.Round(Val(DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString) - Val(DS.Tables("Stock_F").Rows(0).Item("SolPay").ToString), Users_Digits)
                .Item(6, Row).Value = DS.Tables("Stock_F").Rows(0).Item("Money").ToString
                .Item(7, Row).Value = DS.Tables("Stock_F").Rows(0).Item("SolM").ToString

                .Item(8, Row).Value = "Cash"
                .Item(10, Row).Value = Format(CDate(DS.Tables("Stock_F").Rows(0).Item("Date").ToString), "yyyy/MM/dd")
                .Item(11, Row).Value = "دفعة كاملة"
                .Item(12, Row).Value = DS.Tables("Stock_F").Rows(0).Item("RMoney").ToString

                .Item(14, Row).Value = DS.Tables("Stock_F").Rows(0).Item("NumCode").ToString
                .Item(15, Row).Value = DS.Tables("Stock_F").Rows(0).Item("Number").ToString
                .Item(16, Row).Value = DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString
                .Item(17, Row).Value = .Item(5, Row).Value
                .Item(18, Row).Value = False
                DS.Clear()
                SumNumbers()
                Color_DG()
                ' Moves two columns right; from column 3 this lands on column 5, the amount,
                ' passing over column 4, which pEditGrid never opens.
                DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(DG.CurrentCell.ColumnIndex + 2)
            End With
        End If
        ' The picker is disposed whether or not an invoice was chosen.
        Frm.Dispose()
    End Sub
    ''' <summary>
    ''' Opens the cheque dialog for a row, passing its current cheque values through shared globals
    ''' and, on OK, writing the dialog's date, number and amount back into columns 19 to 21; any
    ''' other result leaves them untouched.
    ''' </summary>
    Private Sub Activation_Cheque(ByVal Row As Integer)
        On Error Resume Next
        Dim Frm As New OptionsA
        ' tMoney gets the account code from column 1, tCode the cheque number, and tName the
        ' cheque amount as a number.
        tMoney = DG(1, Row).Value : tCode = DG(20, Row).Value : tName = Val(DG(21, Row).Value)
        ' An empty stored date opens at today; otherwise the cell must hold dd/MM/yyyy, the same
        ' format written back on OK, so values round-trip.
        If Convert.ToString(DG(19, Row).Value) = "" Then
            F_Date = Now.Date
        Else
            F_Date = Date.ParseExact(DG(19, Row).Value, "dd/MM/yyyy", Nothing)
        End If
        Frm.Tag = 4
        Frm.ShowDialog(Me)
        If Frm.DialogResult = Windows.Forms.DialogResult.OK Then
            DG(19, Row).Value = Format(Frm.ChqDate.Value, "dd/MM/yyyy")
            DG(20, Row).Value = Frm.SNumChq.Text
            DG(21, Row).Value = Val(Frm.ChqPay.Text)
        End If
    End Sub

    ''' <summary>
    ''' Starts editing from a key. Columns 4 and 10 are never editable, and Enter (13) and Escape
    ''' (27) do nothing here. Code 0 is F2 as passed by DG_KeyDown and opens the editor with the
    ''' current value. Any other character opens an empty editor and replays the key with SendKeys,
    ''' so it becomes the first typed character.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        ' pEditGrid is reached from both DG_KeyDown and DG_KeyPress, so every column except 4 and
        ' 10 can be opened by typing.
        If Col = 4 Or Col = 10 Then Exit Sub
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            If Asc(KeyCode) = 0 Then
                If Col = 0 Then
                    Activation_Item(3)
                    ' An empty date cell opens at SDate's value, which Load sets to today.
                    If DG(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG(Col, Row).Value
                    End If
                ElseIf Col = 6 Then
                    ' The list is loaded before the editor is shown, so the stored value can then
                    ' be placed in its text.
                    Read_SMoney(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG(Col, Row).Value
                ElseIf Col = 8 Then
                    Read_MOfPay(ACombo1)
                    Activation_Item(1)
                    ACombo1.Text = DG(Col, Row).Value
                Else
                    Activation_Item(2)
                    Text1.Text = DG(Col, Row).Value
                End If
                ' End moves the caret after the existing text, so typing after F2 appends rather
                ' than replacing it; the date picker in column 0 is left alone.
                If Col <> 0 Then SendKeys.Send("{End}")
            Else
                If Col = 0 Then
                    Activation_Item(3)
                    If DG(Col, Row).Value = "" Then
                        TDate.Value = SDate.Value
                    Else
                        TDate.Value = DG(Col, Row).Value
                    End If
                ElseIf Col = 6 Then
                    Read_SMoney(ACombo1)
                    ' The combo is emptied and the pressed key replayed, so that key becomes the
                    ' start of the new text.
                    Activation_Item(1) : ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                ElseIf Col = 8 Then
                    Read_MOfPay(ACombo1)
                    Activation_Item(1) : ACombo1.Text = "" : SendKeys.Send(SendKeyText(KeyCode))
                Else
                    Activation_Item(2) : Text1.Text = "" : SendKeys.Send(SendKeyText(KeyCode)) : SendKeys.Send("{End}")
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Resets the sheet for a new batch: posting flag off, buttons and menu items set from
    ''' permissions, grid rebuilt with blank rows, totals zeroed and row headers renumbered.
    ''' </summary>
    Private Sub Fill_Card()
        Send = False : Majed() : Ref() : SumNumbers()
    End Sub

    ''' <summary>
    ''' Doubles every apostrophe so a value can sit inside a quoted SQL literal, e.g. O'Neil becomes
    ''' O''Neil; Nothing becomes an empty string through Convert.ToString.
    ''' </summary>
    Private Function SqlText(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Writes one grid row as a voucher, an ACC_D header plus one ACC_E line, first undoing and
    ''' removing whatever was saved for the row before, and posts it through Make_HR and Ins_To_Pay
    ''' when Users_Check(12) is on. Column 13 links the row to its header, so saving twice updates
    ''' the same header instead of creating another.
    ''' </summary>
    Private Sub SaveRec(ByVal Row As Integer)
        On Error Resume Next
        Dim To_D As String, Pass As String, Key1 As String, NumRD As String = "", SendP As String
        ' Send decides both the status text written to the header and whether balances are posted
        ' at the end.
        Send = Users_Check(12) : Key1 = "" : Pass = ""
        Me.Cursor = Cursors.WaitCursor
        ' All database work happens between Open_Net here and Close_Net at the end.
        Open_Net()
        With DG
            NumRec = Val(.Item(13, Row).Value)
            ' A row that was saved before keeps its voucher number NumB, so a resave does not
            ' renumber it.
            If NumRec <> 0 Then
                Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumRec, "ACC_D", DS)
                NumB = Val(DS.Tables("ACC_D").Rows(0).Item("NumB").ToString)
                ' Only a header marked مرحل, the text written when Send is on, has balance effects
                ' to undo; its NumRec is kept in NumRD and written back below.
                If DS.Tables("ACC_D").Rows(0).Item("SSend").ToString = "مرحل" Then
                    NumRD = DS.Tables("ACC_D").Rows(0).Item("NumRec").ToString
                    Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumRec, "ACC_E", DS)
                    ' Each old line is undone by the same calls that posted it, with the amount
                    ' negated and the same sides: a Maden line reverses side 1 on its own account
                    ' and side 0 on the header's CodeD, and a Daen line the other way round,
                    ' matching how the posting step below assigns sides for payment and receipt
                    ' vouchers.
                    For i As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
                        If Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString) <> 0 Then
                            Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, 1, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                            Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, 0, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                            Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Type").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("NumDoc").ToString), 0, Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), DS.Tables("ACC_E").Rows(i).Item("Date").ToString, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(i).Item("NumCode").ToString))
                        Else
                            Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, 0, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                            Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, 1, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                            Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Type").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("NumDoc").ToString), 1, Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), DS.Tables("ACC_E").Rows(i).Item("Date").ToString, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(i).Item("NumCode").ToString))
                        End If
                        ' Lets the form process pending messages between lines of a long reversal.
                        Application.DoEvents()
                    Next
                End If
                ' Old lines and the matching Stock_D rows (UPrice holding the header number,
                ' NumInv 0, CodeA empty) are deleted whether or not the header was marked, so the
                ' insert below always starts from no lines.
                Data_Delete("ACC_E", " Where [Number] = " & NumRec)
                Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & NumRec)
                DS.Clear()
            End If
            ' A row needs both an account code and an invoice number to be written; a saved row
            ' that no longer has them ends here, with its old lines already removed and its header
            ' left as it was.
            If .Item(1, Row).Value <> "" And .Item(3, Row).Value <> "" Then
                If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Format(SDate.Value, "yyyy/MM/dd")
                ' The text date goes through TDate so To_D can be formatted with S_Date, the date
                ' format used in every statement below.
                TDate.Value = CDate(.Item(0, Row).Value) : To_D = Format(TDate.Value, S_Date)
                ' The payment method chooses the counter account Key1 and its name Pass from user
                ' settings; Cash and Bank also blank the cheque columns 19 to 21. A method
                ' matching none of the three leaves Key1 and Pass empty.
                Select Case .Item(8, Row).Value
                    Case " Cheques"
                        Key1 = Users_Code11 : Pass = Users_Name11
                    Case "Cash"
                        .Item(19, Row).Value = "" : .Item(20, Row).Value = "" : .Item(21, Row).Value = 0
                        Key1 = Users_Code1 : Pass = Users_Name1
                    Case "Bank"
                        .Item(19, Row).Value = "" : .Item(20, Row).Value = "" : .Item(21, Row).Value = 0
                        Key1 = Users_Text05 : Pass = Users_Text06
                End Select
                ' The invoice type sets the voucher kind: the three types in the first case give a
                ' payment voucher and the three in the second a receipt voucher, as the English
                ' NoInvE text written below confirms. Any other type leaves SNoInv as it was, and
                ' if that matches neither kind no header or line is written.
                Select Case .Item(16, Row).Value
                    Case "إدخال", "مر.مبيعات", "مر.إخراج"
                        SNoInv = "إيصال دفع"
                    Case "مبيعات", "إخراج", "نقاط البيع"
                        SNoInv = "إيصال قبض"
                End Select
                ' A new row gets its voucher number from Read_NumB_ACC_D (returned in i), an empty
                ' ACC_D header is created, and its number is stored in column 13, which later
                ' saves and printing key on.
                If NumRec = 0 Then
                    Read_NumB_ACC_D(SNoInv, i, NumRD)
                    NumB = i : NumRec = Add_Rec_Empty(12, "ACC_D") : .Item(13, Row).Value = NumRec
                End If
                ' The same Send flag picks the status text, and To_English supplies the SSendE
                ' value written beside it.
                If Send Then SendP = "مرحل" Else SendP = "غير مرحل"
                If SNoInv = "إيصال قبض" Then
                    ' Receipt header: the amount goes to Maden with Daen 0 and Betwen equal to the
                    ' amount; e.g. 750 gives Maden 750 and Betwen 750.
                    Data_UpDate("ACC_D", "[NoInv] = 'إيصال قبض', [NoInvE] = 'Receipt Voucher', " & "[NumB] = " & NumB & ", [Code] = 2, " & "[Date] = '" & To_D & "', [Daen] = 0, " & "[NumRec] = '" & NumRD & "', " & "[Maden] = " & Val(.Item(5, Row).Value) & ", " & "[Betwen] = " & Val(.Item(5, Row).Value) & ", " & "[Money] = '" & SqlText(.Item(6, Row).Value) & "', " & "[RMoney] = '" & SqlText(.Item(12, Row).Value) & "', " & "[SolM] = " & Val(.Item(7, Row).Value) & ", " & "[CodeD] = '" & Key1 & "', " & "[NameD] = '" & Pass & "', " & "[Note] = '" & SqlText(.Item(11, Row).Value) & "', " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & SendP & "', " & "[SSendE] = '" & To_English(SendP) & "', " & "[UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                    ' SendP is reused to carry the payment method text into the line's SNumInv
                    ' column.
                    SendP = .Item(8, Row).Value
                    ' The column list names Maden before Daen but the values pass 0 then the
                    ' amount, so a receipt line credits the account (Daen 750) against the
                    ' header's Maden. Column 9 becomes the line note, column 3 SNumDoc, the
                    ' invoice Number in column 15 NumDoc, and the cheque amount, date and number
                    ' fill NCustomer, CCode and Customer.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(.Item(6, Row).Value) & "'" & ", '" & SqlText(.Item(12, Row).Value) & "', " & Val(.Item(7, Row).Value) & ", " & Val(.Item(14, Row).Value) & ", '" & SqlText(.Item(1, Row).Value) & "', '" & SqlText(.Item(2, Row).Value) & "', " & "0, " & Val(.Item(5, Row).Value) & ", '" & SqlText(.Item(9, Row).Value) & "', " & Change_To_String(False) & ", '" & SqlText(SendP) & "', " & "0, '" & SqlText(.Item(3, Row).Value) & "', " & Val(.Item(15, Row).Value) & ", 0, " & Val(.Item(21, Row).Value) & ", '" & SqlText(.Item(19, Row).Value) & "', '" & SqlText(.Item(20, Row).Value) & "', '" & To_D & "'")
                ElseIf SNoInv = "إيصال دفع" Then
                    ' Payment header mirrors the receipt: Daen holds the amount, Maden is 0 and
                    ' Betwen is negated, so 750 gives Betwen -750.
                    Data_UpDate("ACC_D", "[NoInv] = 'إيصال دفع', [NoInvE] = 'Payment Voucher', " & "[NumB] = " & NumB & ", [Code] = 2, " & "[Date] = '" & To_D & "', [Maden] = 0, " & "[NumRec] = '" & NumRD & "', " & "[Daen] = " & Val(.Item(5, Row).Value) & ", " & "[Betwen] = " & -Val(.Item(5, Row).Value) & ", " & "[Money] = '" & SqlText(.Item(6, Row).Value) & "', " & "[RMoney] = '" & SqlText(.Item(12, Row).Value) & "', " & "[SolM] = " & Val(.Item(7, Row).Value) & ", " & "[CodeD] = '" & Key1 & "', " & "[NameD] = '" & Pass & "', " & "[Note] = '" & SqlText(.Item(11, Row).Value) & "', " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & SendP & "', " & "[SSendE] = '" & To_English(SendP) & "', " & "[UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                    SendP = .Item(8, Row).Value
                    ' Here the column list swaps Daen and Maden while the values keep their order,
                    ' so the amount lands in Maden on the line.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Daen], [Maden], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(.Item(6, Row).Value) & "'" & ", '" & SqlText(.Item(12, Row).Value) & "', " & Val(.Item(7, Row).Value) & ", " & Val(.Item(14, Row).Value) & ", '" & SqlText(.Item(1, Row).Value) & "', '" & SqlText(.Item(2, Row).Value) & "', " & "0, " & Val(.Item(5, Row).Value) & ", '" & SqlText(.Item(9, Row).Value) & "', " & Change_To_String(False) & ", '" & SqlText(SendP) & "', " & "0, '" & SqlText(.Item(3, Row).Value) & "', " & Val(.Item(15, Row).Value) & ", 0, " & Val(.Item(21, Row).Value) & ", '" & SqlText(.Item(19, Row).Value) & "', '" & SqlText(.Item(20, Row).Value) & "', '" & To_D & "'")
                End If
                ' Posting runs only when Send is on. For a receipt the counter account Key1 takes
                ' side 1 and the row's account side 0; a payment swaps them. A negative result
                ' from the account-side Make_HR call shows the exclamation message naming the
                ' account code and name, and the save carries on.
                If Send = True Then
                    If SNoInv = "إيصال قبض" Then
                        Make_HR(Val(.Item(5, Row).Value), Val(.Item(7, Row).Value), .Item(6, Row).Value, 1, Key1, NumRec, TDate.Value)
                        If Make_HR(Val(.Item(5, Row).Value), Val(.Item(7, Row).Value), .Item(6, Row).Value, 0, .Item(1, Row).Value, NumRec, TDate.Value) < 0 Then
                            MsgBox("تجاوز الحساب " & .Item(1, Row).Value & " - " & .Item(2, Row).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                        End If
                        ' Ins_To_Pay gets the invoice Number from column 15 and side 1 for
                        ' receipts or 0 for payments, the same side codes the reversal loop uses
                        ' for Daen and Maden lines.
                        Ins_To_Pay(Val(.Item(5, Row).Value), 0, Val(.Item(15, Row).Value), 1, Val(.Item(7, Row).Value), NumRec, To_D, .Item(1, Row).Value, .Item(2, Row).Value, Val(.Item(14, Row).Value))
                    ElseIf SNoInv = "إيصال دفع" Then
                        Make_HR(Val(.Item(5, Row).Value), Val(.Item(7, Row).Value), .Item(6, Row).Value, 0, Key1, NumRec, TDate.Value)
                        If Make_HR(Val(.Item(5, Row).Value), Val(.Item(7, Row).Value), .Item(6, Row).Value, 1, .Item(1, Row).Value, NumRec, TDate.Value) < 0 Then
                            MsgBox("تجاوز الحساب " & .Item(1, Row).Value & " - " & .Item(2, Row).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                        End If
                        Ins_To_Pay(Val(.Item(5, Row).Value), 0, Val(.Item(15, Row).Value), 0, Val(.Item(7, Row).Value), NumRec, To_D, .Item(1, Row).Value, .Item(2, Row).Value, Val(.Item(14, Row).Value))
                    End If
                End If
            End If
        End With
        Close_Net()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Runs the SaveRec sequence over every grid row inside a single Open_Net and Close_Net. Rows
    ''' without an account code or invoice number are not written, but any saved header they carry
    ''' still has its lines reversed and removed.
    ''' </summary>
    Private Sub S_Save()
        On Error Resume Next
        Dim To_D As String, Pass As String, Key1 As String, NumRD As String = "", SendP As String
        ' Key1 and Pass are set once here, not once per row; NumRD is reset for each row.
        Send = Users_Check(12) : Key1 = "" : Pass = ""
        Me.Cursor = Cursors.WaitCursor
        Open_Net()
        With DG
            For K As Integer = 0 To .RowCount - 1
                ' NumRD starts empty for each row, so a row whose header was not marked writes an
                ' empty NumRec instead of the previous row's value.
                NumRec = Val(.Item(13, K).Value) : NumRD = ""
                If NumRec <> 0 Then
                    Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumRec, "ACC_D", DS)
                    NumB = Val(DS.Tables("ACC_D").Rows(0).Item("NumB").ToString)
                    If DS.Tables("ACC_D").Rows(0).Item("SSend").ToString = "مرحل" Then
                        NumRD = DS.Tables("ACC_D").Rows(0).Item("NumRec").ToString
                        Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumRec, "ACC_E", DS)
                        For i As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
                            If Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString) <> 0 Then
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, 1, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, 0, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(i).Item("Maden").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Type").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("NumDoc").ToString), 0, Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), DS.Tables("ACC_E").Rows(i).Item("Date").ToString, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(i).Item("NumCode").ToString))
                            Else
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, 0, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                                Make_HR(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), DS.Tables("ACC_E").Rows(i).Item("Money").ToString, 1, DS.Tables("ACC_D").Rows(0).Item("CodeD").ToString, DS.Tables("ACC_E").Rows(i).Item("Number").ToString, DS.Tables("ACC_E").Rows(i).Item("Date").ToString)
                                Ins_To_Pay(-Val(DS.Tables("ACC_E").Rows(i).Item("Daen").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Type").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("NumDoc").ToString), 1, Val(DS.Tables("ACC_E").Rows(i).Item("SolM").ToString), Val(DS.Tables("ACC_E").Rows(i).Item("Number").ToString), DS.Tables("ACC_E").Rows(i).Item("Date").ToString, DS.Tables("ACC_E").Rows(i).Item("Code").ToString, DS.Tables("ACC_E").Rows(i).Item("Name").ToString, Val(DS.Tables("ACC_E").Rows(i).Item("NumCode").ToString))
                            End If
                            Application.DoEvents()
                        Next
                    End If
                    Data_Delete("ACC_E", " Where [Number] = " & NumRec)
                    Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & NumRec)
                    DS.Clear()
                End If
                ' From here each row follows the same write and posting steps as SaveRec, with K
                ' in place of Row.
                If .Item(1, K).Value <> "" And .Item(3, K).Value <> "" Then
                    If .Item(0, K).Value = "" Then .Item(0, K).Value = Format(SDate.Value, "yyyy/MM/dd")
                    TDate.Value = CDate(.Item(0, K).Value) : To_D = Format(TDate.Value, S_Date)
                    Select Case .Item(8, K).Value
                        Case " Cheques"
                            Key1 = Users_Code11 : Pass = Users_Name11
                        Case "Cash"
                            .Item(19, K).Value = "" : .Item(20, K).Value = "" : .Item(21, K).Value = 0
                            Key1 = Users_Code1 : Pass = Users_Name1
                        Case "Bank"
                            .Item(19, K).Value = "" : .Item(20, K).Value = "" : .Item(21, K).Value = 0
                            Key1 = Users_Text05 : Pass = Users_Text06
                    End Select
                    Select Case .Item(16, K).Value
                        Case "إدخال", "مر.مبيعات", "مر.إخراج"
                            SNoInv = "إيصال دفع"
                        Case "مبيعات", "إخراج", "نقاط البيع"
                            SNoInv = "إيصال قبض"
                    End Select
                    ' As in SaveRec, the new header number goes into column 13, so a later save of
                    ' the same row updates rather than adds.
                    If NumRec = 0 Then
                        Read_NumB_ACC_D(SNoInv, i, NumRD)
                        NumB = i : NumRec = Add_Rec_Empty(12, "ACC_D") : .Item(13, K).Value = NumRec
                    End If
                    If Send Then SendP = "مرحل" Else SendP = "غير مرحل"
                    If SNoInv = "إيصال قبض" Then
                        Data_UpDate("ACC_D", "[NoInv] = 'إيصال قبض', [NoInvE] = 'Receipt Voucher', " & "[NumB] = " & NumB & ", [Code] = 2, " & "[Date] = '" & To_D & "', [Daen] = 0, " & "[NumRec] = '" & NumRD & "', " & "[Maden] = " & Val(.Item(5, K).Value) & ", " & "[Betwen] = " & Val(.Item(5, K).Value) & ", " & "[Money] = '" & SqlText(.Item(6, K).Value) & "', " & "[RMoney] = '" & SqlText(.Item(12, K).Value) & "', " & "[SolM] = " & Val(.Item(7, K).Value) & ", " & "[CodeD] = '" & Key1 & "', " & "[NameD] = '" & Pass & "', " & "[Note] = '" & SqlText(.Item(11, K).Value) & "', " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & SendP & "', " & "[SSendE] = '" & To_English(SendP) & "', " & "[UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                        SendP = .Item(8, K).Value
                        Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(.Item(6, K).Value) & "'" & ", '" & SqlText(.Item(12, K).Value) & "', " & Val(.Item(7, K).Value) & ", " & Val(.Item(14, K).Value) & ", '" & SqlText(.Item(1, K).Value) & "', '" & SqlText(.Item(2, K).Value) & "', " & "0, " & Val(.Item(5, K).Value) & ", '" & SqlText(.Item(9, K).Value) & "', " & Change_To_String(False) & ", '" & SqlText(SendP) & "', " & "0, '" & SqlText(.Item(3, K).Value) & "', " & Val(.Item(15, K).Value) & ", 0, " & Val(.Item(21, K).Value) & ", '" & SqlText(.Item(19, K).Value) & "', '" & SqlText(.Item(20, K).Value) & "', '" & To_D & "'")
                    ElseIf SNoInv = "إيصال دفع" Then
                        Data_UpDate("ACC_D", "[NoInv] = 'إيصال دفع', [NoInvE] = 'Payment Voucher', " & "[NumB] = " & NumB & ", [Code] = 2, " & "[Date] = '" & To_D & "', [Maden] = 0, " & "[NumRec] = '" & NumRD & "', " & "[Daen] = " & Val(.Item(5, K).Value) & ", " & "[Betwen] = " & -Val(.Item(5, K).Value) & ", " & "[Money] = '" & SqlText(.Item(6, K).Value) & "', " & "[RMoney] = '" & SqlText(.Item(12, K).Value) & "', " & "[SolM] = " & Val(.Item(7, K).Value) & ", " & "[CodeD] = '" & Key1 & "', " & "[NameD] = '" & Pass & "', " & "[Note] = '" & SqlText(.Item(11, K).Value) & "', " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & SendP & "', " & "[SSendE] = '" & To_English(SendP) & "', " & "[UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
                        SendP = .Item(8, K).Value
                        Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Daen], [Maden], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumRec & ", 1, '" & SqlText(.Item(6, K).Value) & "'" & ", '" & SqlText(.Item(12, K).Value) & "', " & Val(.Item(7, K).Value) & ", " & Val(.Item(14, K).Value) & ", '" & SqlText(.Item(1, K).Value) & "', '" & SqlText(.Item(2, K).Value) & "', " & "0, " & Val(.Item(5, K).Value) & ", '" & SqlText(.Item(9, K).Value) & "', " & Change_To_String(False) & ", '" & SqlText(SendP) & "', " & "0, '" & SqlText(.Item(3, K).Value) & "', " & Val(.Item(15, K).Value) & ", 0, " & Val(.Item(21, K).Value) & ", '" & SqlText(.Item(19, K).Value) & "', '" & SqlText(.Item(20, K).Value) & "', '" & To_D & "'")
                    End If
                    If Send = True Then
                        If SNoInv = "إيصال قبض" Then
                            Make_HR(Val(.Item(5, K).Value), Val(.Item(7, K).Value), .Item(6, K).Value, 1, Key1, NumRec, TDate.Value)
                            If Make_HR(Val(.Item(5, K).Value), Val(.Item(7, K).Value), .Item(6, K).Value, 0, .Item(1, K).Value, NumRec, TDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(1, K).Value & " - " & .Item(2, K).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                            Ins_To_Pay(Val(.Item(5, K).Value), 0, Val(.Item(15, K).Value), 1, Val(.Item(7, K).Value), NumRec, To_D, .Item(1, K).Value, .Item(2, K).Value, Val(.Item(14, K).Value))
                        ElseIf SNoInv = "إيصال دفع" Then
                            Make_HR(Val(.Item(5, K).Value), Val(.Item(7, K).Value), .Item(6, K).Value, 0, Key1, NumRec, TDate.Value)
                            If Make_HR(Val(.Item(5, K).Value), Val(.Item(7, K).Value), .Item(6, K).Value, 1, .Item(1, K).Value, NumRec, TDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(1, K).Value & " - " & .Item(2, K).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                            Ins_To_Pay(Val(.Item(5, K).Value), 0, Val(.Item(15, K).Value), 0, Val(.Item(7, K).Value), NumRec, To_D, .Item(1, K).Value, .Item(2, K).Value, Val(.Item(14, K).Value))
                        End If
                    End If
                End If
            Next
        End With
        Close_Net()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Enables the New and Print buttons and the EditAC and MoveAC items from permission checks;
    ''' Fill_Card calls it each time the sheet is reset.
    ''' </summary>
    Private Sub Majed()
        On Error Resume Next
        CmdNew.Enabled = Users_CheckL(23)
        CmdPrint.Enabled = Users_CheckL(25)

        EditAC.Enabled = Users_EmpChk(12)
        MoveAC.Enabled = Users_CheckL(153)
    End Sub

    ''' <summary>
    ''' Recomputes TotalIn and TotalOut from every row that has an account code and renumbers every
    ''' row header from 1.
    ''' </summary>
    Private Sub SumNumbers()
        On Error Resume Next
        Dim SolM As Double = 0
        ' Totals restart at zero; on an empty grid they stay zero and nothing is rounded.
        TotalOut.Text = 0 : TotalIn.Text = 0
        With DG
            If .RowCount > 0 Then
                For i As Integer = 0 To .RowCount - 1
                    If .Item(1, i).Value <> "" Then
                        SolM = Val(.Item(7, i).Value)
                        ' A row with no rate is given the user's default currency, rate and
                        ' RMoney, so summing can change the row itself.
                        If SolM = 0 Then
                            SolM = Users_SolM1
                            .Item(6, i).Value = Users_Money1
                            .Item(7, i).Value = Users_SolM1
                            .Item(12, i).Value = Users_RmzMoney1
                        End If
                        ' Rows whose type gives a payment voucher in SaveRec add to TotalOut and
                        ' rows giving a receipt voucher add to TotalIn; any other type adds to
                        ' neither.
                        Select Case .Item(16, i).Value
                            Case "إدخال", "مر.مبيعات", "مر.إخراج"
                                ' The amount is converted with the same rule as PSetCellValue: 750
                                ' at rate 3.75 adds 2812.5 when Users_Check(33) is on and 200 when
                                ' it is off.
                                If Users_Check(33) Then
                                    TotalOut.Text = Val(TotalOut.Text) + (Val(.Item(5, i).Value) * SolM)
                                Else
                                    TotalOut.Text = Val(TotalOut.Text) + (Val(.Item(5, i).Value) / SolM)
                                End If
                            Case "مبيعات", "إخراج", "نقاط البيع"
                                If Users_Check(33) Then
                                    TotalIn.Text = Val(TotalIn.Text) + (Val(.Item(5, i).Value) * SolM)
                                Else
                                    TotalIn.Text = Val(TotalIn.Text) + (Val(.Item(5, i).Value) / SolM)
                                End If
                        End Select
                    End If
                    ' Headers are numbered for every row, including empty ones.
                    .Rows(i).HeaderCell.Value = (i + 1).ToString
                Next
                ' Rounding to Users_Digits happens once, on the totals, not on each row's
                ' contribution.
                TotalIn.Text = Math.Round(Val(TotalIn.Text), Users_Digits)
                TotalOut.Text = Math.Round(Val(TotalOut.Text), Users_Digits)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Prints the saved rows only: it builds one OR filter for their invoices and one for their
    ''' voucher headers, loads both into DS and hands them to the report.
    ''' </summary>
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        On Error Resume Next
        Dim I As Integer
        gStr = "" : gStr1 = ""
        With DG
            ' Column 13 marks a saved row; its invoice Number (column 15) goes to gStr and its
            ' header number to gStr1. Two saved rows with invoices 40 and 41 and headers 7 and 9
            ' give " Where Number = 40 OR Number = 41" and " Where Number = 7 OR Number = 9".
            For I = 0 To .RowCount - 1
                If Val(.Item(13, I).Value) <> 0 Then
                    If gStr = "" Then
                        gStr = " Where Number = " & Val(.Item(15, I).Value)
                        gStr1 = " Where Number = " & Val(.Item(13, I).Value)
                    Else
                        gStr = gStr & " OR Number = " & Val(.Item(15, I).Value)
                        gStr1 = gStr1 & " OR Number = " & Val(.Item(13, I).Value)
                    End If
                End If
            Next
        End With
        ' With no saved rows nothing is read or printed.
        If gStr = "" Then Exit Sub
        Read_To_DataSet("SELECT * FROM Stock_F" & gStr, "Stock_F", DS)
        Read_To_DataSet("SELECT * FROM ACC_D_E" & gStr1, "ACC_D_E", DS)
        ' DS is cleared afterwards so later lookups start from empty tables.
        ClassReportA.Print_Crystal(DS, 5, True)
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Starts a new batch without saving the current sheet, then returns focus to the grid.
    ''' </summary>
    Private Sub CmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdNew.Click
        Fill_Card() : DG.Focus()
    End Sub

    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        ' The prompt appears only when New_Edit(21) and Users_Check(3) are both set; otherwise the
        ' form closes at once without saving.
        If New_Edit(21) And Users_Check(3) Then
            ' OkCancel (1) Or AbortRetryIgnore (2) gives style 3, the Yes/No/Cancel button set,
            ' which is why the answer is compared with Cancel and Yes.
            i = MsgBox(LMessage(17), MsgBoxStyle.Question Or MsgBoxStyle.OkCancel Or MsgBoxStyle.AbortRetryIgnore, STitle)
            If i = MsgBoxResult.Cancel Then
                Exit Sub
            End If
            Ok = True : Me.Cursor = Cursors.WaitCursor
            ' Only Yes saves the whole sheet; No closes without saving.
            If i = MsgBoxResult.Yes Then
                S_Save()
            End If
            Me.Cursor = Cursors.Default : If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub


    Private Sub FrmQMA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' F9 and F12 focus the button and send Enter, so the button's own Click handler does the
        ' work; F9 is ignored while New is disabled.
        If e.KeyCode = System.Windows.Forms.Keys.F9 And CmdNew.Enabled Then
            CmdNew.Focus() : SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = System.Windows.Forms.Keys.F12 Then
            CmdExit.Focus() : SendKeys.Send("{Enter}")
        End If
    End Sub


    Private Sub FrmQMA2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' SNoInv starts from the shared tNoInv and the default date from today. Fill_Card sets the
        ' column widths before Auto_Size widens the grid, so the extra width falls to column 9's
        ' Fill mode.
        SNoInv = tNoInv : SDate.Value = Now.Date
        Fill_Card() : Auto_Size()
    End Sub

    ''' <summary>
    ''' Key handling for the text editor: Enter commits and moves on, saving the row when its last
    ''' visible column is passed; Escape cancels; Up and Down commit and move vertically.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                ' Commits to the cell recorded when the editor opened, then returns focus to the
                ' grid so the moves below act on it.
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                ' Moves to the next visible column, unless the invoice picker already moved the
                ' cursor. Columns 12 to 21 are hidden, so from column 11
                ' the search runs out at index 21; the row is then saved and the cursor drops to
                ' the next row.
                If LastCol < DG.ColumnCount - 1 Then
                    i = DG.CurrentCell.ColumnIndex
                    Do While i < DG.ColumnCount - 1 And DG.CurrentCell.ColumnIndex = LastCol
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG.ColumnCount - 1 Then
                        SaveRec(DG.CurrentRow.Index)
                        ' The saved row's date, code, name and account number go into shared
                        ' globals and are copied into the next row if its date cell is empty; e.g.
                        ' after row 4 is saved the cursor lands on row 5, column 0, and an empty
                        ' row 5 takes row 4's values, so consecutive payments for one account need
                        ' only a new invoice.
                        gStr = DG.Item(0, DG.CurrentRow.Index).Value : tCode = DG.Item(1, DG.CurrentRow.Index).Value : tName = DG.Item(2, DG.CurrentRow.Index).Value
                        tCodeR = Val(DG.Item(14, DG.CurrentRow.Index).Value)
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                        If DG.Item(0, DG.CurrentRow.Index).Value = "" Then
                            DG.Item(0, DG.CurrentRow.Index).Value = gStr
                            DG.Item(1, DG.CurrentRow.Index).Value = tCode
                            DG.Item(2, DG.CurrentRow.Index).Value = tName
                            DG.Item(14, DG.CurrentRow.Index).Value = tCodeR
                        End If
                    End If
                Else
                    ' Reached only when the edited column is the grid's last column; the row is
                    ' saved and the cursor moves down, unless this is already the last row.
                    If DG.CurrentRow.Index + 1 <> DG.RowCount Then
                        SaveRec(DG.CurrentRow.Index)
                        gStr = DG.Item(0, DG.CurrentRow.Index).Value : tCode = DG.Item(1, DG.CurrentRow.Index).Value : tName = DG.Item(2, DG.CurrentRow.Index).Value
                        tCodeR = Val(DG.Item(14, DG.CurrentRow.Index).Value)
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                        If DG.Item(0, DG.CurrentRow.Index).Value = "" Then
                            DG.Item(0, DG.CurrentRow.Index).Value = gStr
                            DG.Item(1, DG.CurrentRow.Index).Value = tCode
                            DG.Item(2, DG.CurrentRow.Index).Value = tName
                            DG.Item(14, DG.CurrentRow.Index).Value = tCodeR
                        End If
                    End If
                End If
                ' Landing on column 3 opens the invoice picker at once, seeded from the row's code
                ' and name.
                If DG.CurrentCell.ColumnIndex = 3 Then
                    Activation_FrmSL1(DG.Item(1, DG.CurrentRow.Index).Value, DG.Item(2, DG.CurrentRow.Index).Value, DG.Item(3, DG.CurrentRow.Index).Value, DG.CurrentRow.Index)
                End If
            ' Escape discards the typed text; the editor hides without any commit.
            Case Keys.Escape
                bDoNotEdit = False : Text1.Visible = False : DG.Focus()
            ' Up and Down commit first, then replay the arrow so the grid moves from the committed
            ' cell.
            Case Keys.Up
                PSetCellValue(LastCol, LastRow) : DG.Focus()
                SendKeys.Send("{Up}")
            Case Keys.Down
                PSetCellValue(LastCol, LastRow) : DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub

    ''' <summary>
    ''' One handler serves both the text box and the combo box through its Handles list, so neither
    ''' editor accepts a typed apostrophe.
    ''' </summary>
    Private Sub Text1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACombo1.KeyPress, Text1.KeyPress
        If e.KeyChar = "'" Then e.Handled = True
    End Sub

    ''' <summary>
    ''' Enter commits and moves to the next visible column; unlike the text editor and the grid it
    ''' does not save when the row's end is passed, and only moves to column 0 of the next row.
    ''' </summary>
    Private Sub ACombo1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ACombo1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                If LastCol < DG.ColumnCount - 1 Then
                    i = DG.CurrentCell.ColumnIndex
                    Do While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG.ColumnCount - 1 Then DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                    ' Choosing the cheque method in column 8 moves the cursor to column 9, which
                    ' opens the cheque dialog straight away.
                    If Convert.ToString(DG.Item(8, DG.CurrentRow.Index).Value) = " Cheques" And DG.CurrentCell.ColumnIndex = 9 Then Activation_Cheque(DG.CurrentRow.Index)
                Else
                    If DG.CurrentRow.Index + 1 <> DG.RowCount Then DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False : ACombo1.Visible = False : DG.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Same navigation as the combo editor without the cheque step; the date editor only opens on
    ''' column 0, so the search normally stops at the next visible column.
    ''' </summary>
    Private Sub TDate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TDate.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                If LastCol < DG.ColumnCount - 1 Then
                    i = DG.CurrentCell.ColumnIndex
                    Do While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG.ColumnCount - 1 Then DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                Else
                    If DG.CurrentRow.Index + 1 <> DG.RowCount Then DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                End If
            Case Keys.Escape
                bDoNotEdit = False : TDate.Visible = False : DG.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' Grid keys: F2 edits the current value, F3 copies the cell above, F4 opens the lookup for
    ''' columns 0, 1, 2, 3, 6 and 8, and Enter moves to the next visible column, saving the row when
    ''' its end is passed. Nothing happens on an empty grid.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount > 0 Then
            If e.KeyCode = Keys.F2 Then
                ' Chr(0) tells pEditGrid to open the editor with the cell's current value instead
                ' of replaying a key.
                pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F3 And DG.CurrentCell.RowIndex > 0 Then
                ' F3 does nothing on the first row, where there is no row above to copy from.
                DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index).Value = DG.Item(DG.CurrentCell.ColumnIndex, DG.CurrentRow.Index - 1).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 0 Then
                Activation_Item(3)
                If DG.Item(0, DG.CurrentRow.Index).Value = "" Then
                    TDate.Value = SDate.Value
                Else
                    TDate.Value = DG.Item(0, DG.CurrentRow.Index).Value
                End If
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 1 Then
                Activation_FrmAL2(DG.Item(1, DG.CurrentRow.Index).Value, "", DG.CurrentRow.Index)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 2 Then
                Activation_FrmAL2("", DG.Item(2, DG.CurrentRow.Index).Value, DG.CurrentRow.Index)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 3 Then
                Activation_FrmSL1(DG.Item(1, DG.CurrentRow.Index).Value, DG.Item(2, DG.CurrentRow.Index).Value, DG.Item(3, DG.CurrentRow.Index).Value, DG.CurrentRow.Index)
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 6 Then
                Read_SMoney(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.F4 And DG.CurrentCell.ColumnIndex = 8 Then
                Read_MOfPay(ACombo1)
                Activation_Item(1)
                ACombo1.Text = DG.Item(8, DG.CurrentRow.Index).Value
            ElseIf e.KeyCode = Keys.Enter Then
                ' The key press is suppressed so the grid does not also run its own Enter move,
                ' and no character reaches DG_KeyPress.
                e.SuppressKeyPress = True
                If DG.CurrentCell.ColumnIndex < DG.ColumnCount - 1 Then
                    i = DG.CurrentCell.ColumnIndex
                    Do While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit Do
                        End If
                    Loop
                    If i = DG.ColumnCount - 1 Then
                        SaveRec(DG.CurrentRow.Index)
                        gStr = DG.Item(0, DG.CurrentRow.Index).Value : tCode = DG.Item(1, DG.CurrentRow.Index).Value : tName = DG.Item(2, DG.CurrentRow.Index).Value
                        tCodeR = Val(DG.Item(14, DG.CurrentRow.Index).Value)
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                        If DG.Item(0, DG.CurrentRow.Index).Value = "" Then
                            DG.Item(0, DG.CurrentRow.Index).Value = gStr
                            DG.Item(1, DG.CurrentRow.Index).Value = tCode
                            DG.Item(2, DG.CurrentRow.Index).Value = tName
                            DG.Item(14, DG.CurrentRow.Index).Value = tCodeR
                        End If
                    End If
                Else
                    If DG.CurrentRow.Index + 1 <> DG.RowCount Then
                        SaveRec(DG.CurrentRow.Index)
                        gStr = DG.Item(0, DG.CurrentRow.Index).Value : tCode = DG.Item(1, DG.CurrentRow.Index).Value : tName = DG.Item(2, DG.CurrentRow.Index).Value
                        tCodeR = Val(DG.Item(14, DG.CurrentRow.Index).Value)
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(0)
                        If DG.Item(0, DG.CurrentRow.Index).Value = "" Then
                            DG.Item(0, DG.CurrentRow.Index).Value = gStr
                            DG.Item(1, DG.CurrentRow.Index).Value = tCode
                            DG.Item(2, DG.CurrentRow.Index).Value = tName
                            DG.Item(14, DG.CurrentRow.Index).Value = tCodeR
                        End If
                    End If
                End If
                ' After moving, column 3 opens the invoice picker and, for a cheque row, column 9
                ' opens the cheque dialog, as in the editor handlers.
                If DG.CurrentCell.ColumnIndex = 3 Then
                    Activation_FrmSL1(DG.Item(1, DG.CurrentRow.Index).Value, DG.Item(2, DG.CurrentRow.Index).Value, DG.Item(3, DG.CurrentRow.Index).Value, DG.CurrentRow.Index)
                ElseIf Convert.ToString(DG.Item(8, DG.CurrentRow.Index).Value) = " Cheques" And DG.CurrentCell.ColumnIndex = 9 Then
                    Activation_Cheque(DG.CurrentRow.Index)
                End If
                ' Lets the form process pending messages before the handler returns.
                Application.DoEvents()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Double-click mirrors F4 on columns 0, 1, 2, 3, 6 and 8; other columns do nothing.
    ''' </summary>
    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.CurrentCell.ColumnIndex = 0 Then
            Activation_Item(3)
            If DG.Item(0, DG.CurrentRow.Index).Value = "" Then
                TDate.Value = SDate.Value
            Else
                TDate.Value = DG.Item(0, DG.CurrentRow.Index).Value
            End If
        ElseIf DG.CurrentCell.ColumnIndex = 1 Then
            Activation_FrmAL2(DG.Item(1, DG.CurrentRow.Index).Value, "", DG.CurrentRow.Index)
        ElseIf DG.CurrentCell.ColumnIndex = 2 Then
            Activation_FrmAL2("", DG.Item(2, DG.CurrentRow.Index).Value, DG.CurrentRow.Index)
        ElseIf DG.CurrentCell.ColumnIndex = 3 Then
            Activation_FrmSL1(DG.Item(1, DG.CurrentRow.Index).Value, DG.Item(2, DG.CurrentRow.Index).Value, DG.Item(3, DG.CurrentRow.Index).Value, DG.CurrentRow.Index)
        ElseIf DG.CurrentCell.ColumnIndex = 6 Then
            Read_SMoney(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(6, DG.CurrentRow.Index).Value
        ElseIf DG.CurrentCell.ColumnIndex = 8 Then
            Read_MOfPay(ACombo1)
            Activation_Item(1)
            ACombo1.Text = DG.Item(8, DG.CurrentRow.Index).Value
        End If
    End Sub

    ''' <summary>
    ''' A click while an editor is open commits it to LastCol and LastRow, the cell it was opened
    ''' on, not the clicked cell.
    ''' </summary>
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        If bDoNotEdit = True Then PSetCellValue(LastCol, LastRow)
    End Sub

    ''' <summary>
    ''' Every character typed on the grid goes to pEditGrid, which opens an editor for it unless it
    ''' is Enter or Escape.
    ''' </summary>
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell IsNot Nothing Then pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub

    ''' <summary>
    ''' Runs for each formatted cell and sets the same grid-wide styles every time: pink default
    ''' rows, white alternating rows (the pair Color_DG restores), and a bold dark-blue Tahoma 11
    ''' for amount column 5.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.LightPink
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        DG.Columns(5).DefaultCellStyle.ForeColor = Color.DarkBlue
        DG.Columns(5).DefaultCellStyle.Font = New Font("Tahoma", 11, FontStyle.Bold)
    End Sub

    ''' <summary>
    ''' Looks up the current row's account in ACC_A on each mouse press and shows PopMnu on a right
    ''' click when that account's Mos is 1.
    ''' </summary>
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        Dim T As Integer = 0
        If DG.RowCount = 0 Then Exit Sub
        ' Rows without an account code are skipped before any query runs.
        If DG.Item(1, DG.CurrentRow.Index).Value = "" Then Exit Sub
        ' The same query runs through the command and reader of whichever provider DatabaseType
        ' names; each branch keeps the account's Number in the shared T_NumRec.
        If DatabaseType = DBType.SqlServer Then
            GSQLCmd.CommandText = "SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(DG.Item(1, DG.CurrentRow.Index).Value) & "'" : GDR = GSQLCmd.ExecuteReader
            GDR.Read()
            If GDR.HasRows Then
                T = GDR("Mos")
                T_NumRec = GDR("Number")
            End If
            GDR.Close()
        ElseIf DatabaseType = DBType.Access Then
            AccessCmd.CommandText = "SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(DG.Item(1, DG.CurrentRow.Index).Value) & "'" : AccessDR = AccessCmd.ExecuteReader
            AccessDR.Read()
            If AccessDR.HasRows Then
                T = AccessDR("Mos")
                T_NumRec = AccessDR("Number")
            End If
            AccessDR.Close()
        ElseIf DatabaseType = DBType.MySQL Then
            MySQLCmd.CommandText = "SELECT * FROM ACC_A Where Code = '" & SqlText(DG.Item(1, DG.CurrentRow.Index).Value) & "'" : MyDR = MySQLCmd.ExecuteReader
            MyDR.Read()
            If MyDR.HasRows Then
                T = MyDR("Mos")
                T_NumRec = MyDR("Number")
            End If
            MyDR.Close()
        End If

        ' T stays 0 when the code is not found, so the menu appears only for an account whose Mos
        ' is 1, and only on the right button; the lookup itself runs for every button.
        If Not T = 1 Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            ' The account code is left in tCode for the menu items to use.
            tCode = DG.Item(1, DG.CurrentRow.Index).Value
            PopMnu.Show(MousePosition.X, MousePosition.Y)
        End If
    End Sub

    ''' <summary>
    ''' Opens the account form, modeless when Users_Check(10) is set and modal otherwise.
    ''' </summary>
    Private Sub EditAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditAC.Click
        On Error Resume Next
        Dim frm As New FrmANA2
        ' New_Edit(1) is taken from Users_EmpChk(12), the same check that enables this item in
        ' Majed; Is_Save(1) and GSearch(2) are reset before the form opens.
        New_Edit(1) = Users_EmpChk(12) : Is_Save(1) = False
        GSearch(2) = ""
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub

    ''' <summary>
    ''' Opens FrmIAA2 with the same modeless-or-modal choice; T_NumRec and tCode from the last right
    ''' click in DG_MouseDown are still set when it opens.
    ''' </summary>
    Private Sub MoveAC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MoveAC.Click
        Dim Frm As New FrmIAA2
        If Users_Check(10) Then
            Frm.Show(Me)
        Else
            Frm.ShowDialog(Me)
        End If
    End Sub
End Class
