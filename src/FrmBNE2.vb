' Builds an adjustment list from TempDG, which is another form's grid, in DG. Rows whose quantity
' columns are nonzero are copied in, the user types new quantities, and the rows that changed are
' saved as one Stock_F header with Stock_G lines. Users_Check(11) chooses between two layouts: 17
' columns, where TempDG's columns 19 and 42 each give a separate row, or 20 columns, where both
' feed one row with a conversion factor. Typing in DG goes through pEditGrid and Activation_Item,
' which float Text1 over the cell and record LastCol, LastRow and bDoNotEdit. Text1_KeyDown or
' DG_CellClick then calls PSetCellValue to write the value back and recompute the hidden
' difference columns. S_Save reports success through Ok, which CmdSave_Click and CmdExit_Click
' read to decide whether to close.
Imports MySql.Data.MySqlClient
Public Class FrmBNE2
    ''' <summary>
    ''' Ok is written by S_Save and read by the Save and Exit handlers. The form-level i is also
    ''' reused as the column scan index in both Enter-key handlers.
    ''' </summary>
    Dim Ok As Boolean, i, j As Integer
    Dim DS As New DataSet
    '----
    Dim LastCol As Integer
    ''' <summary>
    ''' LastCol and LastRow keep the cell that Text1 is editing, so the value is committed to that
    ''' cell even after the grid's current cell has moved, as it has by the time DG_CellClick fires.
    ''' </summary>
    Dim LastRow As Integer
    ''' <summary>
    ''' True while Text1 is open over a cell. DG_CellClick uses it to commit the pending edit, and
    ''' PSetCellValue and Escape reset it.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Swl and Shl first hold the old grid width and form height, then become the growth amounts.
    ''' For example, a form growing from 500 to 700 pixels high gives Shl = 200, so the grid gets
    ''' 200 taller and each button moves 200 down. CmdExit moves down only, never sideways.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Dim Swl As Integer, Shl As Integer
        Me.Top = 20 : Me.Left = 20
        Swl = DG.Width : Shl = Me.Height
        Me.Width = FrmMain.ToolStrip1.Width - 40 : Me.Height = FrmMain.Height - 40
        ' Swl is taken only after DG.Width is reset, so it measures how far the grid actually
        ' widened.
        DG.Width = Me.Width - 40 : Swl = DG.Width - Swl : Shl = Me.Height - Shl
        DG.Height = DG.Height + Shl
        CmdPrint.Top = CmdPrint.Top + Shl : CmdXLS.Top = CmdXLS.Top + Shl : CmdSave.Top = CmdSave.Top + Shl : CmdExit.Top = CmdExit.Top + Shl
        CmdPrint.Left = CmdPrint.Left + Swl : CmdXLS.Left = CmdXLS.Left + Swl : CmdSave.Left = CmdSave.Left + Swl
    End Sub
    ''' <summary>
    ''' Save, export and print need at least one row. Each button is then enabled from its own
    ''' Users_CheckL code, and the popup items are enabled regardless of row count.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            CmdSave.Enabled = Users_CheckL(52)
            CmdXLS.Enabled = Users_CheckL(55)
            CmdPrint.Enabled = Users_CheckL(55)
        Else
            CmdSave.Enabled = False
            CmdXLS.Enabled = False
            CmdPrint.Enabled = False
        End If
        Edit_E.Enabled = Users_CheckL(12)
        Move_E.Enabled = Users_CheckL(161)
    End Sub
    ''' <summary>
    ''' Rebuilds DG from TempDG and sets up one of two column layouts. iRow starts at -1 and is
    ''' increased before each write, so the first added row is index 0.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim i, j, iRow As Integer
        With DG
            iRow = -1
            If Users_Check(11) Then
                .ColumnCount = 17
                .Columns(1).HeaderText = "Warehouse" : .Columns(2).HeaderText = "Group" : .Columns(3).HeaderText = "Product Code" : .Columns(4).HeaderText = "Product Name"
                .Columns(5).HeaderText = "Product Status" : .Columns(6).HeaderText = "Size" : .Columns(7).HeaderText = "Color"
                .Columns(8).HeaderText = "Qty Now" : .Columns(9).HeaderText = "New Qty" : .Columns(10).HeaderText = "Type"
                .Columns(11).HeaderText = "Unit Price" : .Columns(12).HeaderText = "Total Amount" : .Columns(13).HeaderText = "Currency" : .Columns(14).HeaderText = "Curr Code"
                .Columns(15).HeaderText = "Curr Rate" : .Columns(16).HeaderText = "Qty"
                Me.Cursor = Cursors.WaitCursor
                ' Always removes index 0. The loop count is fixed when the loop starts, so every
                ' old row goes.
                For i = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next

                ' In this layout one TempDG row can give two DG rows. A row with 5 in column 19
                ' and 3 in column 42 yields one row with Qty Now 5 (type from column 20) and one
                ' with Qty Now 3 (type from column 43).
                For j = 0 To TempDG.RowCount - 1
                    If Val(TempDG.Item(19, j).Value) <> 0 Then
                        .RowCount = .RowCount + 1
                        iRow = iRow + 1
                        .Item(0, iRow).Value = TempDG.Item(0, j).Value
                        ' When TempDG's warehouse cell is hidden, Users_Stock is used as the
                        ' warehouse instead.
                        If TempDG.Item(1, j).Visible Then
                            .Item(1, iRow).Value = TempDG.Item(1, j).Value
                        Else
                            .Item(1, iRow).Value = Users_Stock
                        End If
                        .Item(2, iRow).Value = TempDG.Item(2, j).Value
                        .Item(3, iRow).Value = TempDG.Item(3, j).Value
                        .Item(4, iRow).Value = TempDG.Item(4, j).Value
                        .Item(5, iRow).Value = TempDG.Item(6, j).Value 'Product Status
                        .Item(6, iRow).Value = TempDG.Item(8, j).Value 'Product Size
                        .Item(7, iRow).Value = TempDG.Item(12, j).Value 'Product Color
                        .Item(8, iRow).Value = TempDG.Item(19, j).Value
                        .Item(10, iRow).Value = TempDG.Item(20, j).Value
                        ' The unit price comes from Get_UPrice, called with the product code and
                        ' the Type just written to column 10. The currency columns 13 to 15 are
                        ' then filled from the user's Money1 settings.
                        .Item(11, iRow).Value = Get_UPrice(.Item(3, iRow).Value, "", .Item(10, iRow).Value, Users_PurPrice, Users_SolM1, Users_Money1, True)
                        .Item(13, iRow).Value = Users_Money1
                        .Item(14, iRow).Value = Users_RmzMoney1
                        .Item(15, iRow).Value = Users_SolM1
                        ' The row header shows a 1-based line number.
                        .Rows(iRow).HeaderCell.Value = (iRow + 1).ToString
                    End If
                    If Val(TempDG.Item(42, j).Value) <> 0 Then
                        .RowCount = .RowCount + 1
                        iRow = iRow + 1
                        .Item(0, iRow).Value = TempDG.Item(0, j).Value
                        If TempDG.Item(1, j).Visible Then
                            .Item(1, iRow).Value = TempDG.Item(1, j).Value
                        Else
                            .Item(1, iRow).Value = Users_Stock
                        End If
                        .Item(2, iRow).Value = TempDG.Item(2, j).Value
                        .Item(3, iRow).Value = TempDG.Item(3, j).Value
                        .Item(4, iRow).Value = TempDG.Item(4, j).Value
                        .Item(5, iRow).Value = TempDG.Item(6, j).Value 'Product Status
                        .Item(6, iRow).Value = TempDG.Item(8, j).Value 'Product Size
                        .Item(7, iRow).Value = TempDG.Item(12, j).Value 'Product Color
                        .Item(8, iRow).Value = TempDG.Item(42, j).Value
                        .Item(10, iRow).Value = TempDG.Item(43, j).Value
                        .Item(11, iRow).Value = Get_UPrice(.Item(3, iRow).Value, "", .Item(10, iRow).Value, Users_PurPrice, Users_SolM1, Users_Money1, True)
                        .Item(13, iRow).Value = Users_Money1
                        .Item(14, iRow).Value = Users_RmzMoney1
                        .Item(15, iRow).Value = Users_SolM1
                        .Rows(iRow).HeaderCell.Value = (iRow + 1).ToString
                    End If
                    ' Size and Color visibility follow TempDG's matching columns. DoEvents keeps
                    ' the form responsive while large lists are copied.
                    .Columns(6).Visible = TempDG.Columns(8).Visible
                    .Columns(7).Visible = TempDG.Columns(12).Visible
                    System.Windows.Forms.Application.DoEvents()
                Next
                ' Column 0 stays hidden but is saved as NumCode and used by the popup menu. Column
                ' 16, also hidden, receives New Qty minus Qty Now from PSetCellValue.
                .Columns(0).Visible = False
                .Columns(1).Width = 100 : .Columns(2).Width = 120 : .Columns(3).Width = 90 : .Columns(5).Width = 65 : .Columns(6).Width = 100 : .Columns(7).Width = 100
                .Columns(8).Width = 70 : .Columns(9).Width = 70 : .Columns(10).Width = 55 : .Columns(11).Width = 70 : .Columns(12).Visible = False : .Columns(13).Width = 100 : .Columns(14).Width = 55 : .Columns(15).Width = 55
                .Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .Columns(16).Visible = False
                DS.Clear()
            Else
                ' The second layout gives one row per TempDG row that has a nonzero value in
                ' column 19 or column 42.
                .ColumnCount = 20
                .Columns(1).HeaderText = "Warehouse" : .Columns(2).HeaderText = "Group" : .Columns(3).HeaderText = "Product Code" : .Columns(4).HeaderText = "Product Name"
                .Columns(5).HeaderText = "Product Status" : .Columns(6).HeaderText = "Size" : .Columns(7).HeaderText = "Color"
                .Columns(8).HeaderText = "Qty Now" : .Columns(9).HeaderText = "Equal" : .Columns(10).HeaderText = "New Qty" : .Columns(11).HeaderText = "Conver sion"
                .Columns(12).HeaderText = "Equal" : .Columns(13).HeaderText = "Unit Price" : .Columns(14).HeaderText = "Total Amount" : .Columns(15).HeaderText = "Currency"
                .Columns(16).HeaderText = "Curr Code" : .Columns(17).HeaderText = "Curr Rate" : .Columns(18).HeaderText = "Qty" : .Columns(19).HeaderText = "Equal"
                Me.Cursor = Cursors.WaitCursor
                For i = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next
                For j = 0 To TempDG.RowCount - 1
                    If Val(TempDG.Item(19, j).Value) <> 0 Or Val(TempDG.Item(42, j).Value) <> 0 Then
                        .RowCount = .RowCount + 1
                        iRow = iRow + 1
                        .Item(0, iRow).Value = TempDG.Item(0, j).Value
                        If TempDG.Item(1, j).Visible Then
                            .Item(1, iRow).Value = TempDG.Item(1, j).Value
                        Else
                            .Item(1, iRow).Value = Users_Stock
                        End If
                        .Item(2, iRow).Value = TempDG.Item(2, j).Value
                        .Item(3, iRow).Value = TempDG.Item(3, j).Value
                        .Item(4, iRow).Value = TempDG.Item(4, j).Value
                        .Item(5, iRow).Value = TempDG.Item(6, j).Value 'Product Status
                        .Item(6, iRow).Value = TempDG.Item(8, j).Value 'Product Size
                        .Item(7, iRow).Value = TempDG.Item(12, j).Value 'Product Color
                        ' Qty Now comes from TempDG column 42, and the first Equal column comes
                        ' from column 19.
                        .Item(8, iRow).Value = TempDG.Item(42, j).Value
                        .Item(9, iRow).Value = TempDG.Item(19, j).Value

                        ' The conversion factor is Equal divided by Qty Now, rounded to
                        ' Users_Digits. For example, 12 / 3 = 4. When Qty Now is 0, the Conversion
                        ' cell stays empty.
                        If Val(.Item(8, iRow).Value) <> 0 Then
                            .Item(11, iRow).Value = Math.Round(Val(.Item(9, iRow).Value) / Val(.Item(8, iRow).Value), Users_Digits)
                        End If
                        ' There is no Type column in this layout, so the price type is read
                        ' directly from TempDG column 20.
                        .Item(13, iRow).Value = Get_UPrice(.Item(3, iRow).Value, "", TempDG.Item(20, j).Value, Users_PurPrice, Users_SolM1, Users_Money1, True)
                        .Item(15, iRow).Value = Users_Money1
                        .Item(16, iRow).Value = Users_RmzMoney1
                        .Item(17, iRow).Value = Users_SolM1
                        .Rows(iRow).HeaderCell.Value = (iRow + 1).ToString
                    End If
                    .Columns(6).Visible = TempDG.Columns(8).Visible
                    .Columns(7).Visible = TempDG.Columns(12).Visible
                    System.Windows.Forms.Application.DoEvents()
                Next
                .Columns(0).Visible = False
                .Columns(1).Width = 100 : .Columns(2).Width = 120 : .Columns(3).Width = 90 : .Columns(5).Width = 65 : .Columns(6).Width = 100 : .Columns(7).Width = 100
                .Columns(8).Width = 60 : .Columns(9).Width = 60 : .Columns(10).Width = 60 : .Columns(11).Width = 55 : .Columns(12).Width = 60 : .Columns(13).Width = 70
                .Columns(14).Visible = False : .Columns(15).Width = 100 : .Columns(16).Width = 55 : .Columns(17).Width = 55
                .Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                ' Columns 18 and 19 are hidden and hold the two differences that S_Save writes.
                .Columns(18).Visible = False : .Columns(19).Visible = False
                DS.Clear()
            End If
        End With
        ' Called after the rebuild so the buttons match the new row count.
        S_Enabled()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Writes Text1 back only when the editor is open, then always clears bDoNotEdit. Because of
    ''' this, a click with no edit in progress changes nothing.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible Then
                .Item(Col, Row).Value = Val(Text1.Text)
                If Users_Check(11) Then
                    ' In the first layout, column 16 = New Qty minus Qty Now. For example, typing
                    ' 8 over a Qty Now of 5 gives 3. S_Save saves only rows where this value is
                    ' nonzero.
                    .Item(16, Row).Value = Math.Round(Val(Text1.Text) - Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Editing New Qty or Conversion recomputes Equal as their product, for example
                    ' 3 × 4 = 12. Editing Equal recomputes Conversion as Equal / New Qty, which is
                    ' skipped when New Qty is 0.
                    If Col = 10 Or Col = 11 Then 'New Qty 
                        .Item(12, Row).Value = Math.Round(Val(.Item(10, Row).Value) * Val(.Item(11, Row).Value), Users_Digits)
                    ElseIf Col = 12 And Val(.Item(10, Row).Value) <> 0 Then 'Equal
                        .Item(11, Row).Value = Math.Round(Val(.Item(12, Row).Value) / Val(.Item(10, Row).Value), Users_Digits)
                    End If
                    ' Both differences are recomputed after any edit, so columns 18 and 19 always
                    ' reflect the current values of columns 8 to 12.
                    .Item(18, Row).Value = Math.Round(Val(.Item(10, Row).Value) - Val(.Item(8, Row).Value), Users_Digits)
                    .Item(19, Row).Value = Math.Round(Val(.Item(12, Row).Value) - Val(.Item(9, Row).Value), Users_Digits)
                End If
                Text1.Visible = False
            End If
            bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' Sets bDoNotEdit first, so that a click during editing commits the edit. The recorded LastRow
    ''' and LastCol are what the commit later uses.
    ''' </summary>
    Private Sub Activation_Item()
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        With DG.CurrentCell
            ' The display rectangle is relative to DG, so DG's Left and Top are added to place
            ' Text1 in the same coordinates DG is positioned in.
            Dim rect As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
            Text1.Size = DG.CurrentCell.Size
            Text1.Left = rect.Left + DG.Left
            Text1.Top = rect.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
        End With
        Text1.Visible = True : Text1.Focus()
    End Sub
    ''' <summary>
    ''' Only column 9 is editable in the first layout, and only columns 10 to 12 in the second.
    ''' Enter (13) and Escape (27) never open the editor. 0 is F2 as passed by DG_KeyDown,
    ''' and it opens the editor with the cell's current value. Any other key opens it empty and
    ''' re-sends that key as the first character.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Col <> 9 And Users_Check(11) Then Exit Sub
        If (Col < 10 Or Col > 12) And Not Users_Check(11) Then Exit Sub
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            If Asc(KeyCode) = 0 Then
                Activation_Item()
                Text1.Text = DG.Item(Col, Row).Value
                ' {End} puts the caret after the existing value, so typing appends to it.
                System.Windows.Forms.SendKeys.Send("{End}")
            Else
                Activation_Item() : Text1.Text = ""
                ' Text1 now has focus, so re-sending the key typed on the grid makes it the first
                ' character in the editor.
                System.Windows.Forms.SendKeys.Send(SendKeyText(KeyCode))
                System.Windows.Forms.SendKeys.Send("{End}")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Turns Nothing or DBNull into an empty string and doubles single quotes so the value can sit
    ''' inside a quoted SQL literal. For example, a'b becomes a''b.
    ''' </summary>
    Private Function SqlText(ByVal Value As Object) As String
        If Value Is Nothing OrElse IsDBNull(Value) Then Return ""
        Return Replace(CStr(Value), "'", "''")
    End Function
    ''' <summary>
    ''' After the user confirms, creates an empty Stock_F record and inserts one Stock_G line per
    ''' changed row. NumP numbers the lines from 1 and NA sums their amounts, and finally the header
    ''' is updated. Any error jumps to S_Save_Err.
    ''' </summary>
    Private Sub S_Save()
        On Error GoTo S_Save_Err
        Dim NumB As Integer
        If MsgBox(LMessage(25), MsgBoxStyle.YesNo + MsgBoxStyle.Question, STitle) = MsgBoxResult.Yes Then
            Dim S_Num As String = "", S_Pay As String, NA As Double = 0
            S_Pay = ""
            Me.Cursor = Cursors.WaitCursor : Open_Net()
            ' NumB and S_Num are passed here and later written into the header's NumB and NumInv.
            Read_NumB_Stock_F("إدخال", NumB, S_Num)

            ' T_NumRec becomes the [Number] that links every Stock_G line to this header, and it
            ' is also the key in the final Data_UpDate.
            T_NumRec = CInt(Add_Rec_Empty(13, "Stock_F"))

            Ok = True : NumP = 1
            ' Both Date1 and Date2 are written as today's date, formatted with S_Date.
            SDate.Value = Now.Date
            With DG
                For i As Integer = 0 To .RowCount - 1
                    ' In the first layout, Qty is the difference in column 16, UPrice comes from
                    ' column 11, and Total is their product rounded. For example, a difference of
                    ' 3 at 2.5 gives 7.5.
                    If Val(.Item(16, i).Value) <> 0 And Users_Check(11) Then
                        ' S_Pay is overwritten on every saved row, so the header's Pay field ends
                        ' up holding the status of the last saved row.
                        S_Pay = .Item(5, i).Value
                        ' The Stock_A row for this product code supplies the Gather value, read
                        ' from Rows(0).
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(3, i).Value) & "'", "Stock_A", DS)
                        '--------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], " & _
                        "[Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                        T_NumRec & ", " & NumP & ", '" & SqlText(.Item(1, i).Value) & "', '" & SqlText(.Item(2, i).Value) & "', " & Val(.Item(0, i).Value) & ", '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "'," & _
                        " '', '', '', '" & SqlText(.Item(6, i).Value) & "', '" & SqlText(.Item(7, i).Value) & "', " & _
                        "'" & Format(SDate.Value, S_Date) & "', '" & Format(SDate.Value, S_Date) & "', '" & SqlText(.Item(10, i).Value) & "', '', 0, 0, " & Val(.Item(16, i).Value) & ", " & Val(.Item(11, i).Value) & ", " & Math.Round(Val(.Item(16, i).Value) * Val(.Item(11, i).Value), Users_Digits) & ", 0, 0, " & _
                        Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        '--------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
                        NA = NA + Val(.Item(16, i).Value) * Val(.Item(11, i).Value)
                        ' Clearing the table makes Rows(0) refer to the next product's lookup
                        ' rather than this one.
                        DS.Tables("Stock_A").Clear()
                        NumP = NumP + 1
                    ElseIf Not Users_Check(11) AndAlso (Val(.Item(18, i).Value) <> 0 Or Val(.Item(19, i).Value) <> 0) Then
                        S_Pay = .Item(5, i).Value
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(3, i).Value) & "'", "Stock_A", DS)
                        '--------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], " & _
                        "[Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                        T_NumRec & ", " & NumP & ", '" & SqlText(.Item(1, i).Value) & "', '" & SqlText(.Item(2, i).Value) & "', " & Val(.Item(0, i).Value) & ", '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "'," & _
                        " '" & Val(.Item(18, i).Value) & "', '', '', '" & SqlText(.Item(6, i).Value) & "', '" & SqlText(.Item(7, i).Value) & "', " & _
                        "'" & Format(SDate.Value, S_Date) & "', '" & Format(SDate.Value, S_Date) & "', '" & Val(.Item(11, i).Value) & "', '', 0, 0, " & Val(.Item(19, i).Value) & ", " & Val(.Item(13, i).Value) & ", " & Math.Round(Val(.Item(19, i).Value) * Val(.Item(13, i).Value), Users_Digits) & ", 0, 0, " & _
                        Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        '--------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
                        NA = NA + Val(.Item(19, i).Value) * Val(.Item(13, i).Value)
                        DS.Tables("Stock_A").Clear()
                        NumP = NumP + 1
                    End If
                Next
            End With
            ' NA is rounded once here, while each line's Total was rounded on its own.
            NA = Math.Round(NA, Users_Digits)
            ' Fills in the header created above with its number, status, totals and currency, and
            ' the Money1 settings match those shown in the grid's currency columns.
            Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [Pay] = '" & SqlText(S_Pay) & "', [NumInv] = '" & S_Num & "', [CodeInv] = 2" & _
                ", [NoInv] = 'إدخال', [NoInvE] = 'Products In', [Total] = " & NA & ", [SolNet] = " & NA & _
                ", [Money] = '" & Users_Money1 & "', [RMoney] = '" & Users_RmzMoney1 & "', [SolM] = " & Users_SolM1 & _
                ", [TSale] = '" & Users_PurPrice & "', [TSaleE] = '" & To_English(Users_PurPrice) & "'", " Where [Number] = " & T_NumRec)
            Close_Net()
            Me.Cursor = Cursors.Default
        Else
            Ok = False
        End If
        Exit Sub
' Resets the cursor and shows the error text. Ok = False tells the callers to keep the form open.
S_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
    Private Sub CmdXls_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdXLS.Click
        ' The export dialog receives this grid to export.
        ExpExcelE.DG = DG : ExpExcelE.ShowDialog(Me)
    End Sub
    Private Sub CmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdPrint.Click
        ' Header and Footer are set before Print_DataGridView is called.
        Header = "* Inventory Adjustment *" : Footer = ""
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    Private Sub CmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdSave.Click
        S_Save()
        ' GSearch(3) is cleared whether or not the save went through.
        GSearch(3) = ""
        If Ok Then
            ' Only after a successful save: FrmSNE14 opens modally with tNoInv and New_Edit(13)
            ' preset, and this form closes when it returns.
            Dim frm As New FrmSNE14 : tNoInv = "Products In" : New_Edit(13) = CmdSave.Enabled : frm.ShowDialog(Me) : Me.Close()
        End If
    End Sub
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        Dim Msg As Integer
        ' The save prompt appears only when saving is possible and Users_Check(3) is true.
        ' Otherwise the form closes directly.
        If CmdSave.Enabled And Users_Check(3) Then
            ' AbortRetryIgnore (2) plus OKCancel (1) gives 3, the YesNoCancel style, which is why
            ' the result is compared with Cancel and Yes.
            Msg = MsgBox(LMessage(17), MsgBoxStyle.Question + vbAbortRetryIgnore + MsgBoxStyle.OkCancel, STitle)
            ' Ok is set to True before the optional save; S_Save resets it to False when its own
            ' confirmation is declined or a step fails, which keeps the form open.
            If Msg = MsgBoxResult.Cancel Then Exit Sub Else Ok = True : Me.Cursor = Cursors.WaitCursor : If Msg = MsgBoxResult.Yes Then S_Save()
            ' Answering No leaves Ok at True, so the form closes without saving.
            Me.Cursor = Cursors.Default : If Ok Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' F10 and F12 focus a button and send Enter to it, which triggers that button's Click handler.
    ''' </summary>
    Private Sub FrmBNE2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.F10 And CmdSave.Enabled Then
            CmdSave.Focus() : System.Windows.Forms.SendKeys.Send("{Enter}")
        ElseIf e.KeyCode = Keys.F12 Then
            CmdExit.Focus() : System.Windows.Forms.SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmBNE2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The form is sized before Ref fills the grid.
        Auto_Size() : Ref()
    End Sub
    ''' <summary>
    ''' Enter, Up and Down commit the value to the recorded cell before moving. Escape closes the
    ''' editor without writing.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case Keys.Enter
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                If LastCol < DG.ColumnCount - 1 Then
                    ' Scans right for the next visible column. If the scan ends on the last column
                    ' index, the cursor moves to column 1 of the next row. For example, in the
                    ' first layout, moving from column 15 skips the hidden column 16 and lands on
                    ' the next row.
                    i = DG.CurrentCell.ColumnIndex
                    Do While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i) : Exit Do
                    Loop
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(1)
                    End If
                ElseIf DG.CurrentRow.Index + 1 <> DG.RowCount Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(1)
                End If
            ' Escape skips PSetCellValue, so the cell keeps its old value and the difference
            ' columns are not recomputed.
            Case Keys.Escape : bDoNotEdit = False : Text1.Visible = False : DG.Focus()
            ' The arrow key is re-sent after focus returns to DG, so the grid performs the move
            ' itself.
            Case Keys.Up : PSetCellValue(LastCol, LastRow) : DG.Focus() : System.Windows.Forms.SendKeys.Send("{Up}")
            Case Keys.Down : PSetCellValue(LastCol, LastRow) : DG.Focus() : System.Windows.Forms.SendKeys.Send("{Down}")
        End Select
    End Sub
    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount > 0 Then
            ' F2 passes Chr(0), which pEditGrid treats as opening the editor with the cell's
            ' current value.
            If e.KeyCode = Keys.F2 Then
                pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf e.KeyCode = Keys.F8 Then
                ' F8 removes the row from the grid only. Once removed, S_Save never sees it.
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
            ElseIf e.KeyCode = Keys.Enter Then
                ' Suppressing the key stops the grid's own move-down on Enter, so the column scan
                ' below decides where the cursor goes.
                e.SuppressKeyPress = True
                If DG.CurrentCell.ColumnIndex < DG.ColumnCount - 1 Then
                    i = DG.CurrentCell.ColumnIndex
                    Do While i < DG.ColumnCount - 1
                        i = i + 1
                        If DG.Columns(i).Visible = True Then DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i) : Exit Do
                    Loop
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(1)
                    End If
                ElseIf DG.CurrentRow.Index + 1 <> DG.RowCount Then
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(1)
                End If
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
    End Sub
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' Commits to the cell recorded in LastCol and LastRow, not to the cell that was just
        ' clicked.
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        ' Every typed character goes to pEditGrid, which ignores columns that are not editable in
        ' the current layout.
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Reapplied on every formatting event, giving rows that alternate between light green and
        ' white.
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        If DG.RowCount = 0 Then Exit Sub
        ' Rows with an empty product code do not show the popup menu.
        If DG.Item(3, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            ' Show returns without waiting for a choice, so tCode, tGroup and T_NumRec are set
            ' before any menu item's Click runs.
            tCode = DG.Item(3, DG.CurrentRow.Index).Value : tGroup = DG.Item(2, DG.CurrentRow.Index).Value : T_NumRec = DG.Item(0, DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub Text1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        ' Apostrophes are blocked in the editor before they ever reach the grid.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    ' ----popup menu---------------------------------------------------------------------------
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        ' Presets Is_Save(3), GSearch(1) and New_Edit(3) for FrmANE6. Users_Check(10) chooses
        ' whether it opens modeless or modal.
        On Error Resume Next
        Dim frm As New FrmANE6
        Is_Save(3) = False : GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        ' tMensure and tColor are cleared before FrmBAE44 opens, using the same modeless or modal
        ' choice as Edit_E.
        Dim frm As New FrmBAE44
        tMensure = "" : tColor = ""
        If Users_Check(10) Then
            frm.Show(Me)
        Else
            frm.ShowDialog(Me)
        End If
    End Sub
End Class
