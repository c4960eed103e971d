''' <summary>
''' Builds an inventory adjustment grid from the rows of TempDG, lets the user type new counts into
''' it, and saves the nonzero differences as a new Stock_F header with Stock_G lines.
''' Users_Check(11) picks one of two layouts: 17 columns with one grid row per nonzero quantity in
''' TempDG columns 19 and 42, or 20 columns with both quantities on one row plus a conversion ratio.
''' Ref fills the grid at load, and pEditGrid and Activation_Item float the Text1 box over a cell.
''' PSetCellValue writes the typed value back and recomputes the difference columns that S_Save
''' reads. LastCol, LastRow and bDoNotEdit carry the open edit between these handlers.
''' </summary>
Public Class FrmBNA2
    ''' <summary>
    ''' Result of the last save attempt: S_Save clears it on decline or error, and CmdSave_Click and
    ''' CmdExit_Click close the form only when it is True.
    ''' </summary>
    Dim Ok As Boolean
    ''' <summary>
    ''' Class-level i is the column cursor of the Enter navigation loops in Text1_KeyDown and
    ''' DG_KeyDown; Ref and S_Save declare their own locals of the same name.
    ''' </summary>
    Dim i As Integer, j As Integer
    ''' <summary>
    ''' Scratch DataSet that S_Save fills with one Stock_A row per saved line to read its Gather
    ''' value, clearing the table after each use.
    ''' </summary>
    Dim DS As New DataSet()
    ''' <summary>
    ''' Cell being edited in Text1, captured by Activation_Item so the commit still targets it after
    ''' focus or the current cell moves.
    ''' </summary>
    Dim LastCol As Integer, LastRow As Integer
    ''' <summary>
    ''' True while Text1 holds an uncommitted edit; DG_CellClick uses it to commit before the click
    ''' changes the current cell.
    ''' </summary>
    Dim bDoNotEdit As Boolean = False
    ''' <summary>
    ''' Sizes the form to FrmMain, then grows DG and moves the buttons by the same deltas: W1 and H1
    ''' first hold the old grid width and form height and then become the growth amounts. For
    ''' example, a form going from 500 to 700 high gives H1 = 200, so DG gets 200 taller and each
    ''' button drops 200.
    ''' </summary>
    Private Sub Auto_Size()
        Dim W1 As Integer, H1 As Integer
        On Error Resume Next
        Me.Top = 20
        Me.Left = 20
        W1 = DG.Width()
        H1 = Me.Height()
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
        DG.Width = Me.Width - 40
        W1 = DG.Width - W1
        H1 = Me.Height - H1
        DG.Height = DG.Height + H1
        CmdPrint.Top = CmdPrint.Top + H1
        CmdXLS.Top = CmdXLS.Top + H1
        CmdSave.Top = CmdSave.Top + H1
        CmdExit.Top = CmdExit.Top + H1
        ' CmdExit gets only the vertical shift; the other three buttons also slide right by the
        ' grid's width growth.
        CmdPrint.Left = CmdPrint.Left + W1
        CmdXLS.Left = CmdXLS.Left + W1
        CmdSave.Left = CmdSave.Left + W1
    End Sub
    ''' <summary>
    ''' Save, export and print need at least one grid row plus their Users_CheckL permission; the
    ''' two context-menu items depend only on permissions.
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
    ''' Rebuilds DG from TempDG, removing existing rows first, in the layout Users_Check(11) picks.
    ''' h is the index of the last added row, so it starts at -1 and is incremented before each new
    ''' row is filled; row headers show the 1-based number. Unit prices come from Get_UPrice with
    ''' the user's currency settings, which are also copied into each row.
    ''' </summary>
    Private Sub Ref()
        On Error Resume Next
        Dim i As Integer, j As Integer, i1 As Integer, R1 As Integer
        Dim h As Integer = -1
        With DG
            ' Layout with one row per quantity: a TempDG row with nonzero values in both column 19
            ' and column 42 becomes two grid rows, each with its quantity in column 8 and its unit
            ' in column 10. Column 9 takes the typed new count and column 16 the adjustment that
            ' PSetCellValue derives.
            If Users_Check(11) = True Then
                .ColumnCount = 17
                .Columns(1).HeaderText = "المستودع"
                .Columns(2).HeaderText = "المجموعة"
                .Columns(3).HeaderText = "رمز المادة"
                .Columns(4).HeaderText = "إسم المادة"
                .Columns(5).HeaderText = "حالة المادة"
                .Columns(6).HeaderText = "القياس"
                .Columns(7).HeaderText = "اللون"
                .Columns(8).HeaderText = "الكمية الحالية"
                .Columns(9).HeaderText = "الكمية الجديدة"
                .Columns(10).HeaderText = "الوحدة"
                .Columns(11).HeaderText = "السعر الإفرادي"
                .Columns(12).HeaderText = "السعر الإجمالي"
                .Columns(13).HeaderText = "نوع العملة"
                .Columns(14).HeaderText = "رمز العملة"
                .Columns(15).HeaderText = "سعر التعادل"
                .Columns(16).HeaderText = "كمية التسوية"
                Me.Cursor = Cursors.WaitCursor
                ' The bound is taken once at loop start, so removing index 0 that many times
                ' empties the grid before refilling.
                For i1 = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next i1
                For R1 = 0 To TempDG.RowCount - 1
                    If Val(TempDG.Item(19, R1).Value) <> 0 Then
                        .RowCount = .RowCount + 1
                        h += 1
                        .Item(0, h).Value = TempDG.Item(0, R1).Value
                        If TempDG.Item(1, R1).Visible = True Then
                            .Item(1, h).Value = TempDG.Item(1, R1).Value
                        Else
                            ' When TempDG hides its store column, the user's own store fills it
                            ' instead.
                            .Item(1, h).Value = Users_Stock
                        End If
                        .Item(2, h).Value = TempDG.Item(2, R1).Value
                        .Item(3, h).Value = TempDG.Item(3, R1).Value
                        .Item(4, h).Value = TempDG.Item(4, R1).Value
                        .Item(5, h).Value = TempDG.Item(6, R1).Value
                        .Item(6, h).Value = TempDG.Item(8, R1).Value
                        .Item(7, h).Value = TempDG.Item(12, R1).Value
                        .Item(8, h).Value = TempDG.Item(19, R1).Value
                        .Item(10, h).Value = TempDG.Item(20, R1).Value
                        ' Unit price for the item code and the unit just copied into column 10.
                        .Item(11, h).Value = Get_UPrice(.Item(3, h).Value, "", .Item(10, h).Value, Users_PurPrice, Users_SolM1, Users_Money1, True)
                        .Item(13, h).Value = Users_Money1
                        .Item(14, h).Value = Users_RmzMoney1
                        .Item(15, h).Value = Users_SolM1
                        .Rows(h).HeaderCell.Value = (h + 1).ToString
                    End If
                    ' Second check on the same TempDG row, for the quantity in column 42 with its
                    ' unit in column 43, added as a separate grid row.
                    If Val(TempDG.Item(42, R1).Value) <> 0 Then
                        .RowCount = .RowCount + 1
                        h += 1
                        .Item(0, h).Value = TempDG.Item(0, R1).Value
                        If TempDG.Item(1, R1).Visible = True Then
                            .Item(1, h).Value = TempDG.Item(1, R1).Value
                        Else
                            .Item(1, h).Value = Users_Stock
                        End If
                        .Item(2, h).Value = TempDG.Item(2, R1).Value
                        .Item(3, h).Value = TempDG.Item(3, R1).Value
                        .Item(4, h).Value = TempDG.Item(4, R1).Value
                        .Item(5, h).Value = TempDG.Item(6, R1).Value
                        .Item(6, h).Value = TempDG.Item(8, R1).Value
                        .Item(7, h).Value = TempDG.Item(12, R1).Value
                        .Item(8, h).Value = TempDG.Item(42, R1).Value
                        .Item(10, h).Value = TempDG.Item(43, R1).Value
                        .Item(11, h).Value = Get_UPrice(.Item(3, h).Value, "", .Item(10, h).Value, Users_PurPrice, Users_SolM1, Users_Money1, True)
                        .Item(13, h).Value = Users_Money1
                        .Item(14, h).Value = Users_RmzMoney1
                        .Item(15, h).Value = Users_SolM1
                        .Rows(h).HeaderCell.Value = (h + 1).ToString
                    End If
                    ' Measure and color columns follow TempDG's visibility; this is set on every
                    ' pass, and each pass gives the same value.
                    .Columns(6).Visible = TempDG.Columns(8).Visible
                    .Columns(7).Visible = TempDG.Columns(12).Visible
                    ' DoEvents lets the form repaint while long TempDG lists are copied.
                    Application.DoEvents()
                Next R1
                .Columns(0).Visible = False
                .Columns(1).Width = 100
                .Columns(2).Width = 120
                .Columns(3).Width = 90
                .Columns(5).Width = 65
                .Columns(6).Width = 100
                .Columns(7).Width = 100
                .Columns(8).Width = 70
                .Columns(9).Width = 70
                .Columns(10).Width = 55
                .Columns(11).Width = 70
                ' Column 12 stays hidden; column 16, the adjustment, is hidden too but is still
                ' read by S_Save.
                .Columns(12).Visible = False
                .Columns(13).Width = 100
                .Columns(14).Width = 55
                .Columns(15).Width = 55
                .Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .Columns(16).Visible = False
                DS.Clear()
            Else
                ' Combined layout: one row per TempDG row with either quantity nonzero, with
                ' column 8 from TempDG column 42 and column 9 from column 19. Column 11 holds
                ' their ratio, so 24 in column 9 and 4 in column 8 give 6. Columns 10 and 12 take
                ' the typed new values, and 18 and 19 the differences PSetCellValue derives.
                .ColumnCount = 20
                .Columns(1).HeaderText = "المستودع"
                .Columns(2).HeaderText = "المجموعة"
                .Columns(3).HeaderText = "رمز المادة"
                .Columns(4).HeaderText = "إسم المادة"
                .Columns(5).HeaderText = "حالة المادة"
                .Columns(6).HeaderText = "القياس"
                .Columns(7).HeaderText = "اللون"
                .Columns(8).HeaderText = "الكمية الحالية"
                .Columns(9).HeaderText = "ما يعادل"
                .Columns(10).HeaderText = "الكمية الجديدة"
                .Columns(11).HeaderText = "معدل التحويل"
                .Columns(12).HeaderText = "ما يعادل"
                .Columns(13).HeaderText = "السعر الإفرادي"
                .Columns(14).HeaderText = "السعر الإجمالي"
                .Columns(15).HeaderText = "نوع العملة"
                .Columns(16).HeaderText = "رمز العملة"
                .Columns(17).HeaderText = "سعر التعادل"
                .Columns(18).HeaderText = "كمية التسوية"
                .Columns(19).HeaderText = "ما يعادل"
                Me.Cursor = Cursors.WaitCursor
                For i1 = 0 To .RowCount - 1
                    .Rows.RemoveAt(0)
                Next i1
                For R1 = 0 To TempDG.RowCount - 1
                    If Val(TempDG.Item(19, R1).Value) <> 0 Or Val(TempDG.Item(42, R1).Value) <> 0 Then
                        .RowCount = .RowCount + 1
                        h += 1
                        .Item(0, h).Value = TempDG.Item(0, R1).Value
                        If TempDG.Item(1, R1).Visible = True Then
                            .Item(1, h).Value = TempDG.Item(1, R1).Value
                        Else
                            .Item(1, h).Value = Users_Stock
                        End If
                        .Item(2, h).Value = TempDG.Item(2, R1).Value
                        .Item(3, h).Value = TempDG.Item(3, R1).Value
                        .Item(4, h).Value = TempDG.Item(4, R1).Value
                        .Item(5, h).Value = TempDG.Item(6, R1).Value
                        .Item(6, h).Value = TempDG.Item(8, R1).Value
                        .Item(7, h).Value = TempDG.Item(12, R1).Value
                        .Item(8, h).Value = TempDG.Item(42, R1).Value
                        .Item(9, h).Value = TempDG.Item(19, R1).Value
                        ' The ratio is left empty when column 8 is zero, so there is no division
                        ' by zero.
                        If Val(.Item(8, h).Value) <> 0 Then
                            .Item(11, h).Value = Math.Round(Val(.Item(9, h).Value) / Val(.Item(8, h).Value), Users_Digits)
                        End If
                        ' The price uses TempDG's column 20 unit, the one paired with the column
                        ' 19 quantity.
                        .Item(13, h).Value = Get_UPrice(.Item(3, h).Value, "", TempDG.Item(20, R1).Value, Users_PurPrice, Users_SolM1, Users_Money1, True)
                        .Item(15, h).Value = Users_Money1
                        .Item(16, h).Value = Users_RmzMoney1
                        .Item(17, h).Value = Users_SolM1
                        .Rows(h).HeaderCell.Value = (h + 1).ToString
                    End If
                    .Columns(6).Visible = TempDG.Columns(8).Visible
                    .Columns(7).Visible = TempDG.Columns(12).Visible
                    Application.DoEvents()
                Next R1
                .Columns(0).Visible = False
                .Columns(1).Width = 100
                .Columns(2).Width = 120
                .Columns(3).Width = 90
                .Columns(5).Width = 55
                .Columns(6).Width = 100
                .Columns(7).Width = 100
                .Columns(8).Width = 60
                .Columns(9).Width = 60
                .Columns(10).Width = 60
                .Columns(11).Width = 55
                .Columns(12).Width = 60
                .Columns(13).Width = 70
                ' Hidden columns 14, 18 and 19 still hold values; 18 and 19 are what S_Save
                ' writes.
                .Columns(14).Visible = False
                .Columns(15).Width = 100
                .Columns(16).Width = 55
                .Columns(17).Width = 55
                .Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                .Columns(18).Visible = False
                .Columns(19).Visible = False
                DS.Clear()
            End If
        End With
        S_Enabled()
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Commits Text1 into the cell at Col, Row and recomputes the dependent columns. Nothing is
    ''' written if Text1 is hidden, but bDoNotEdit is cleared either way. In the single layout,
    ''' column 16 becomes new minus current: 8 typed over a current 5 gives 3.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                .Item(Col, Row).Value = Val(Text1.Text)
                If Users_Check(11) = True Then
                    .Item(16, Row).Value = Math.Round(Val(Text1.Text) - Val(.Item(8, Row).Value), Users_Digits)
                Else
                    ' Combined layout: typing into column 10 or 11 recomputes column 12 as their
                    ' product, while typing into column 12 recomputes the ratio in 11 from it.
                    ' With ratio 6, typing 10 into column 10 gives 60 in column 12.
                    If Col = 10 Or Col = 11 Then
                        .Item(12, Row).Value = Math.Round(Val(.Item(10, Row).Value) * Val(.Item(11, Row).Value), Users_Digits)
                    ElseIf Col = 12 Then
                        If Val(.Item(10, Row).Value) <> 0 Then
                            .Item(11, Row).Value = Math.Round(Val(.Item(12, Row).Value) / Val(.Item(10, Row).Value), Users_Digits)
                        End If
                    End If
                    ' These are the differences saved later: with column 8 = 4 and column 9 = 24,
                    ' the example above gives 10 - 4 = 6 in column 18 and 60 - 24 = 36 in column
                    ' 19.
                    .Item(18, Row).Value = Math.Round(Val(.Item(10, Row).Value) - Val(.Item(8, Row).Value), Users_Digits)
                    .Item(19, Row).Value = Math.Round(Val(.Item(12, Row).Value) - Val(.Item(9, Row).Value), Users_Digits)
                End If
                Text1.Visible = False
            End If
            bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' Records the current cell as the edit target and floats Text1 over it with the cell's size
    ''' and colors. The left position is mirrored from the grid's right edge, DG.Width - rect.Width
    ''' - rect.Left, plus DG.Left to convert to form coordinates.
    ''' </summary>
    Private Sub Activation_Item()
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        Dim c As DataGridViewCell = DG.CurrentCell
        Dim rect As Rectangle = DG.GetCellDisplayRectangle(c.ColumnIndex, c.RowIndex, True)
        Text1.Size = DG.CurrentCell.Size
        Text1.Left = DG.Width - rect.Width - rect.Left + DG.Left
        Text1.Top = rect.Top + DG.Top
        Text1.BackColor = DG.CurrentCell.Style.BackColor
        Text1.ForeColor = DG.CurrentCell.Style.ForeColor
        Text1.Visible = True
        Text1.Focus()
    End Sub
    ''' <summary>
    ''' Starts an edit only in editable columns: column 9 in the single layout, columns 10 to 12 in
    ''' the combined one. Enter (13) and Escape (27) never open the box.
    ''' </summary>
    Private Sub pEditGrid(ByVal KeyCode As Char, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Col <> 9 And Users_Check(11) = True Then Exit Sub
        If (Col < 10 Or Col > 12) And Users_Check(11) = False Then Exit Sub
        If Asc(KeyCode) <> 13 And Asc(KeyCode) <> 27 Then
            ' 0 is what DG_KeyDown passes for F2. F2 edits the existing
            ' value, and other keys start a fresh value.
            If Asc(KeyCode) = 0 Then
                Activation_Item()
                Text1.Text = DG.Item(Col, Row).Value
                ' End moves the caret to the end of the copied value.
                SendKeys.Send("{End}")
            Else
                Activation_Item()
                Text1.Text = ""
                ' The pressed key is replayed into the emptied Text1 through SendKeys so it
                ' becomes the first character, then End keeps the caret after it.
                SendKeys.Send(SendKeyText(KeyCode))
                SendKeys.Send("{End}")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal; concatenating
    ''' with "" turns Nothing into an empty string.
    ''' </summary>
    Private Function SqlStr(ByVal Value As Object) As String
        Return Replace("" & Value, "'", "''")
    End Function
    ''' <summary>
    ''' After confirmation, opens the connection, gets a number and code from Read_NumB_Stock_F, and
    ''' creates an empty Stock_F record whose number lands in T_NumRec. It then inserts one Stock_G
    ''' line per row with a nonzero difference, numbered from 1 by NumP. Sol sums quantity times
    ''' price over the lines and is written with the header at the end. Any error jumps to
    ''' S_Save_Err.
    ''' </summary>
    Private Sub S_Save()
        On Error GoTo S_Save_Err
        Dim NumB As Integer, CNo As String = ""
        Dim tSource As String = ""
        Dim Sol# = 0.0#
        Dim i As Integer
        If MsgBox(LMessage(25), vbQuestion + vbYesNo, STitle) = vbYes Then
            tSource = ""
            Me.Cursor = Cursors.WaitCursor
            Open_Net()
            Read_NumB_Stock_F("إدخال", NumB, CNo)
            T_NumRec = Add_Rec_Empty(13, "Stock_F")
            Ok = True : NumP = 1
            ' SDate is set to today, so both Stock_G dates use the save day.
            SDate.Value = Now.Date
            With DG
                For i = 0 To .RowCount - 1
                    ' Single layout: Qty is the column 16 adjustment, UPrice is column 11 and
                    ' Total is their rounded product; the unit text goes into Type.
                    If Val(.Item(16, i).Value) <> 0 And Users_Check(11) = True Then
                        ' tSource keeps the last saved row's column 5 value, which becomes the
                        ' header's Pay field.
                        tSource = .Item(5, i).Value
                        ' The item's Stock_A row supplies Gather; the table is cleared after the
                        ' insert, so Rows(0) is the right item's row on the next pass.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(.Item(3, i).Value) & "'", "Stock_A", DS)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & T_NumRec & ", " & NumP & ", '" & SqlStr(.Item(1, i).Value) & "', '" & SqlStr(.Item(2, i).Value) & "', " & Val(.Item(0, i).Value) & ", '" & SqlStr(.Item(3, i).Value) & "', '" & SqlStr(.Item(4, i).Value) & "'," & " '', '', '', '" & SqlStr(.Item(6, i).Value) & "', '" & SqlStr(.Item(7, i).Value) & "', '" & Format(SDate.Value, S_Date) & "', '" & Format(SDate.Value, S_Date) & "', '" & SqlStr(.Item(10, i).Value) & "', '', 0, 0, " & Val(.Item(16, i).Value) & ", " & Val(.Item(11, i).Value) & ", " & Math.Round(Val(.Item(16, i).Value) * Val(.Item(11, i).Value), Users_Digits) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                        ' Sol accumulates unrounded: 3 at 2.5 and -1 at 4 give 7.5 - 4 = 3.5,
                        ' rounded once after the loop.
                        Sol += Val(.Item(16, i).Value) * Val(.Item(11, i).Value)
                        DS.Tables("Stock_A").Clear()
                        NumP = NumP + 1
                    Else
                        ' The mode test comes first, so quantity-mode rows with no adjustment never
                        ' read columns 18 and 19, which their grid lacks.
                        If Users_Check(11) = False AndAlso (Val(.Item(18, i).Value) <> 0 Or Val(.Item(19, i).Value) <> 0) Then
                            If Users_Check(11) = False Then
                                tSource = .Item(5, i).Value
                                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(.Item(3, i).Value) & "'", "Stock_A", DS)
                                ' Combined layout: Serial holds the column 18 difference, Type the
                                ' ratio from column 11, Qty the column 19 difference and UPrice
                                ' column 13.
                                Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & T_NumRec & ", " & NumP & ", '" & SqlStr(.Item(1, i).Value) & "', '" & SqlStr(.Item(2, i).Value) & "', " & Val(.Item(0, i).Value) & ", '" & SqlStr(.Item(3, i).Value) & "', '" & SqlStr(.Item(4, i).Value) & "'," & " '" & Val(.Item(18, i).Value) & "', '', '', '" & SqlStr(.Item(6, i).Value) & "', '" & SqlStr(.Item(7, i).Value) & "', '" & Format(SDate.Value, S_Date) & "', '" & Format(SDate.Value, S_Date) & "', '" & Val(.Item(11, i).Value) & "', '', 0, 0, " & Val(.Item(19, i).Value) & ", " & Val(.Item(13, i).Value) & ", " & Math.Round(Val(.Item(19, i).Value) * Val(.Item(13, i).Value), Users_Digits) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                                Sol += Val(.Item(19, i).Value) * Val(.Item(13, i).Value)
                                DS.Tables("Stock_A").Clear()
                                NumP = NumP + 1
                            End If
                        End If
                    End If
                Next i
            End With
            Sol = Math.Round(Sol, Users_Digits)
            ' The header gets NumB and CNo from Read_NumB_Stock_F, Total and SolNet from Sol, and
            ' the user's currency and price settings, with CodeInv 2 and the entry labels.
            Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [Pay] = '" & SqlStr(tSource) & "', [NumInv] = '" & CNo & "', [CodeInv] = 2, [NoInv] = 'إدخال', [NoInvE] = 'Products In', [Total] = " & Sol & ", [SolNet] = " & Sol & ", [Money] = '" & Users_Money1 & "', [RMoney] = '" & Users_RmzMoney1 & "', [SolM] = " & Users_SolM1 & ", [TSale] = '" & Users_PurPrice & "', [TSaleE] = '" & To_English(Users_PurPrice) & "'", " Where [Number] = " & T_NumRec)
            Close_Net()
            Me.Cursor = Cursors.Default
        Else
            Ok = False
        End If
        Exit Sub
' Reached from any failing step; resets the cursor, shows the error and clears Ok so callers keep
' the form open.
S_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
    Private Sub CmdXls_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdXLS.Click
        ' The export dialog receives the grid itself through its DG member.
        ExpExcelA.DG = DG
        ExpExcelA.ShowDialog(Me)
    End Sub
    Private Sub CmdPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdPrint.Click
        Header = "* تسوية الجرد *"
        Footer = ""
        ClassPrinterA.Print_DataGridView(DG)
    End Sub
    ''' <summary>
    ''' On a successful save, opens FrmSNA14 modally with tNoInv and New_Edit(13) set, then closes
    ''' this form; GSearch(3) is cleared either way.
    ''' </summary>
    Private Sub CmdSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdSave.Click
        S_Save()
        GSearch(3) = ""
        If Ok = True Then
            Dim FrmI As New FrmSNA14
            tNoInv = "إدخال"
            New_Edit(13) = CmdSave.Enabled
            FrmI.ShowDialog(Me)
            Me.Close()
        End If
    End Sub
    Private Sub CmdExit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CmdExit.Click
        Dim Rsp As Integer
        If (CmdSave.Enabled = True And Users_Check(3) = True) Then
            ' vbAbortRetryIgnore + vbOKCancel adds up to 3, the Yes/No/Cancel button set: Cancel
            ' keeps the form open, Yes saves first and No closes without saving.
            Rsp = MsgBox(LMessage(17), vbQuestion + vbAbortRetryIgnore + vbOKCancel, STitle)
            If Rsp = vbCancel Then Exit Sub
            ' Ok is preset to True so choosing No closes the form; only a failed or declined save
            ' leaves it False.
            Ok = True
            Me.Cursor = Cursors.WaitCursor
            If Rsp = vbYes Then S_Save()
            Me.Cursor = Cursors.Default
            If Ok = True Then Me.Close()
        Else
            Me.Close()
        End If
    End Sub
    Private Sub FrmBNA2_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F10 and F12 act as the save and exit buttons by focusing them and sending Enter; F10
        ' works only while saving is enabled.
        If (e.KeyCode = Keys.F10 And CmdSave.Enabled = True) Then
            CmdSave.Focus()
            SendKeys.Send("{Enter}")
        ElseIf (e.KeyCode = Keys.F12) Then
            CmdExit.Focus()
            SendKeys.Send("{Enter}")
        End If
    End Sub
    Private Sub FrmBNA2_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Auto_Size()
        Ref()
    End Sub
    ''' <summary>
    ''' Return commits and moves to the next visible column, wrapping to column 1 of the next row.
    ''' Escape drops the typed text without writing it. Up and Down commit and then let the grid
    ''' move the current cell.
    ''' </summary>
    Private Sub Text1_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Text1.KeyDown
        On Error Resume Next
        Select Case e.KeyCode
            Case System.Windows.Forms.Keys.Return
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                If LastCol < DG.ColumnCount - 1 Then
                    i = DG.CurrentCell.ColumnIndex
                    While i < DG.ColumnCount - 1
                        i += 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    ' If i ends at the last index, whether no visible column was found or the last
                    ' column was the one selected, the current cell jumps to column 1 of the next
                    ' row. On the last row that row does not exist, and On Error Resume Next
                    ' leaves the selection where the scan put it.
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(1)
                    End If
                Else
                    If DG.CurrentRow.Index + 1 <> DG.RowCount Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(1)
                    End If
                End If
            Case System.Windows.Forms.Keys.Escape
                bDoNotEdit = False
                Text1.Visible = False
                DG.Focus()
            Case System.Windows.Forms.Keys.Up
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Up}")
            Case System.Windows.Forms.Keys.Down
                PSetCellValue(LastCol, LastRow)
                DG.Focus()
                SendKeys.Send("{Down}")
        End Select
    End Sub
    ''' <summary>
    ''' F2 edits the current value, F8 deletes the current row, and Enter moves to the next visible
    ''' cell the same way Text1_KeyDown does, with SuppressKeyPress stopping the grid's own row
    ''' move.
    ''' </summary>
    Private Sub DG_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        On Error Resume Next
        If DG.RowCount > 0 Then
            If (e.KeyCode = System.Windows.Forms.Keys.F2) Then
                pEditGrid(Chr(0), DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
            ElseIf (e.KeyCode = System.Windows.Forms.Keys.F8) Then
                ' The row is removed from the grid only, so S_Save no longer writes a line for it.
                DG.Rows.RemoveAt(DG.CurrentRow.Index)
            ElseIf (e.KeyCode = System.Windows.Forms.Keys.Enter) Then
                e.SuppressKeyPress = True
                If DG.CurrentCell.ColumnIndex < DG.ColumnCount - 1 Then
                    i = DG.CurrentCell.ColumnIndex
                    While i < DG.ColumnCount - 1
                        i += 1
                        If DG.Columns(i).Visible = True Then
                            DG.CurrentCell = DG.Rows(DG.CurrentRow.Index).Cells(i)
                            Exit While
                        End If
                    End While
                    If i = DG.ColumnCount - 1 Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(1)
                    End If
                Else
                    If DG.CurrentRow.Index + 1 <> DG.RowCount Then
                        DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(1)
                    End If
                End If
                Application.DoEvents()
            End If
        End If
    End Sub
    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' A click while Text1 is open commits that edit to the cell recorded in LastCol and
        ' LastRow, not to the clicked one.
        If bDoNotEdit Then PSetCellValue(LastCol, LastRow)
    End Sub
    ''' <summary>
    ''' Any typed character opens an edit through pEditGrid, which filters the columns and the Enter
    ''' and Escape keys.
    ''' </summary>
    Private Sub DG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DG.KeyPress
        If DG.CurrentCell Is Nothing Then Exit Sub
        pEditGrid(e.KeyChar, DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex)
    End Sub
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting
        ' Gives green rows alternating with white; this runs on every formatting event even though
        ' the colors never change.
        DG.DefaultCellStyle.BackColor = Color.LightGreen
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' A right-click on a row with an item code shows the context menu and stores the row's code,
    ''' group and column 0 value in shared variables for the forms Edit_E and Move_E open. T_NumRec
    ''' is the same shared variable that S_Save later overwrites.
    ''' </summary>
    Private Sub DG_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles DG.MouseDown
        If DG.RowCount = 0 Then Exit Sub
        If DG.Item(3, DG.CurrentRow.Index).Value = "" Then Exit Sub
        If e.Button = Windows.Forms.MouseButtons.Right Then
            PopMnu.Show(MousePosition.X, MousePosition.Y)
            tCode = DG.Item(3, DG.CurrentRow.Index).Value
            tGroup = DG.Item(2, DG.CurrentRow.Index).Value
            T_NumRec = DG.Item(0, DG.CurrentRow.Index).Value
        End If
    End Sub
    Private Sub Text1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
        ' Blocking the apostrophe keeps it out of typed values.
        If e.KeyChar = "'" Then e.Handled = True
    End Sub
    ''' <summary>
    ''' Opens FrmANA6 after resetting Is_Save(3) and GSearch(1) and passing the edit permission
    ''' through New_Edit(3); Users_Check(10) chooses between modeless and modal display.
    ''' </summary>
    Private Sub Edit_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Edit_E.Click
        On Error Resume Next
        Dim FrmI As New FrmANA6
        Is_Save(3) = False
        GSearch(1) = ""
        New_Edit(3) = Users_CheckL(12)
        If Users_Check(10) = True Then
            FrmI.Show(Me)
        Else
            FrmI.ShowDialog(Me)
        End If
    End Sub
    ''' <summary>
    ''' Opens FrmBAA44 with tMensure and tColor cleared, shown modeless or modal by Users_Check(10)
    ''' as in Edit_E_Click.
    ''' </summary>
    Private Sub Move_E_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Move_E.Click
        Dim FR As New FrmBAA44
        tMensure = ""
        tColor = ""
        If Users_Check(10) = True Then
            FR.Show(Me)
        Else
            FR.ShowDialog(Me)
        End If
    End Sub
End Class
