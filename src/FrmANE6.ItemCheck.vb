' Edits the goods grid DG2 and the accounts grid DG4 through overlay editors placed over a cell.
' Activation_Item places a combo box or text box over the current cell and sets bDoNotEdit;
' PSetCellValue later reads that editor back, hides it and clears the flag. Numeric entries are
' stored directly and the line total or unit price is recomputed. Other entries go to Check_Wafa,
' which looks the text up in Stock_A or ACC_A, fills the row on a single match, and otherwise
' passes the text to Activation_FrmAL6 or Activation_FrmAL1. Every lookup uses the shared DataSet
' DS and empties it afterwards, and repriced goods lines are followed by SumNumbers.
Partial Public Class FrmANE6
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Applies a text entry to cell (Col, Row) of DG2 (Index 2) or DG4 (Index 4). Lookup columns
    ''' fill the whole row from the database, and any other column gets TextValue as typed.
    ''' </summary>
    Private Sub Check_Wafa(ByVal Index As Integer, ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' With Resume Next, a failed query, conversion or cell access moves on to the next
        ' statement instead of leaving the method.
        On Error Resume Next
        If Index = 2 Then '----This Is For Use To The Name Of Goods----------------------
            Dim S As Integer
            With DG2
                ' An empty TextValue skips every lookup branch and ends in the final Else, so
                ' clearing a code or name cell stores an empty string there.
                If Col = 0 And TextValue <> "" Then '----Check The Code Of Goods---
                    ' The LIKE '%text%' pattern matches anywhere in the code, so typing 12 also
                    ' finds codes 120 and 312. Doubling single quotes keeps the typed text inside
                    ' the SQL literal.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                    ' The row is filled only on exactly one match. With zero or several matches,
                    ' for example three codes containing 12, the Else branch opens the picker
                    ' instead.
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        ' Gather is turned into a Boolean from its string form, and a collecting
                        ' product is refused, leaving the row unchanged.
                        If DS.Tables("Stock_A").Rows(0)("Gather").ToString Then
                            MsgBox("Product introduced by the rejected, because it is a collecting product", MsgBoxStyle.Exclamation, STitle)
                        Else
                            .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                            .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                            .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString


                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("NoTKE").ToString
                            ' Column 6 gets a type only under permission 11. DefType chooses Type1
                            ' when true and Type2 otherwise.
                            If Users_Check(11) Then
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                Else
                                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                End If
                            End If

                            ' The unit price depends on the code, the type in column 6, the column
                            ' 4 entry, LSolM and SMoney. It must be set after columns 4 and 6 so
                            ' it uses the new values.
                            .Item(7, Row).Value = Get_UPrice(.Item(0, Row).Value, "", .Item(6, Row).Value, .Item(4, Row).Value, LSolM.Text, SMoney.Text, True) 'تحديد السعر
                            ' The line total is quantity (column 5) times unit price (column 7),
                            ' rounded to Users_Digits. For example, 3 × 2.5 gives 7.5, and an
                            ' empty quantity gives 0.
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)

                            Call SumNumbers()
                        End If
                    Else
                        ' DS is emptied before the picker so rows from this lookup do not mix with
                        ' the picker's own queries.
                        DS.Clear()
                        Call Activation_FrmAL6(TextValue, "", Row)
                    End If
                    ' DataSet.Clear empties every table in DS, so the next lookup's Rows.Count
                    ' sees only its own result.
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" Then '----Check By Name Of Item-----
                    ' Same flow as the code lookup, but the substring is matched against the
                    ' Arabic-language name column NameA, and the picker receives the text as a
                    ' name.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [NameA] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        If DS.Tables("Stock_A").Rows(0)("Gather").ToString Then
                            MsgBox("Product introduced by the rejected, because it is a collecting product", MsgBoxStyle.Exclamation, STitle)
                        Else
                            .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                            .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                            .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString

                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("NoTKE").ToString

                            If Users_Check(11) Then
                                If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                Else
                                    .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                End If
                            End If

                            .Item(7, Row).Value = Get_UPrice(.Item(0, Row).Value, "", .Item(6, Row).Value, .Item(4, Row).Value, LSolM.Text, SMoney.Text, True) 'تحديد السعر
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)

                            Call SumNumbers()
                        End If
                    Else
                        DS.Clear()
                        Call Activation_FrmAL6("", TextValue, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 4 And TextValue <> "" Then '-------------------------------- Type Mensure-----------------------------
                    ' An edit in the first row applies the choice to every row that has a code,
                    ' not just row 0.
                    If Row = 0 Then
                        ' Rows with an empty code are skipped. Each coded row is looked up by
                        ' exact code and cleared from DS before the next one.
                        For S = 0 To .RowCount - 1
                            If .Item(0, S).Value <> "" Then
                                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(0, S).Value, "'", "''") & "'", "Stock_A", DS)
                                If DS.Tables("Stock_A").Rows.Count > 0 Then
                                    ' Only the listed price-kind names are kept. Any other text is
                                    ' replaced by the item's stored NoTKE, so free text never
                                    ' stays in column 4.
                                    If TextValue = "Last Purchases Price" Or TextValue = "Last Cost Price" Or TextValue = "Maximum Cost Price" Or TextValue = "Average Cost" Or _
                                    TextValue = "Minimum Cost Price" Or TextValue = "Fixed Cost Price" Or TextValue = "Wholesale Price" Or TextValue = "Semi-Wholesale Price" Or _
                                     TextValue = "Distributor Price" Or TextValue = "Export Price" Or TextValue = "Retail" Or TextValue = "Consumer Price" Or _
                                     TextValue = "Last Sale Price" Or TextValue = "Maximum Sale Price" Or TextValue = "Minimum Sale Price" Or TextValue = "Average Sale Price" Then

                                        .Item(4, S).Value = TextValue
                                    Else
                                        .Item(4, S).Value = DS.Tables("Stock_A").Rows(0)("NoTKE").ToString

                                    End If
                                    .Item(7, S).Value = Get_UPrice(.Item(0, S).Value, "", .Item(6, S).Value, .Item(4, S).Value, LSolM.Text, SMoney.Text, True) 'تحديد السعر
                                    .Item(8, S).Value = Math.Round(Val(.Item(5, S).Value) * Val(.Item(7, S).Value), Users_Digits)
                                End If
                                DS.Clear()
                            End If
                        Next
                        ' Totals are refreshed once after the loop rather than for each row.
                        Call SumNumbers()
                    Else
                        ' For any row other than 0, only that row's code is looked up and
                        ' repriced.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(0, Row).Value, "'", "''") & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count > 0 Then
                            If TextValue = "Last Purchases Price" Or TextValue = "Last Cost Price" Or TextValue = "Maximum Cost Price" Or TextValue = "Average Cost" Or _
                            TextValue = "Minimum Cost Price" Or TextValue = "Fixed Cost Price" Or TextValue = "Wholesale Price" Or TextValue = "Semi-Wholesale Price" Or _
                             TextValue = "Distributor Price" Or TextValue = "Export Price" Or TextValue = "Retail" Or TextValue = "Consumer Price" Or _
                             TextValue = "Last Sale Price" Or TextValue = "Maximum Sale Price" Or TextValue = "Minimum Sale Price" Or TextValue = "Average Sale Price" Then

                                .Item(4, Row).Value = TextValue
                            Else
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("NoTKE").ToString

                            End If
                            .Item(7, Row).Value = Get_UPrice(.Item(0, Row).Value, "", .Item(6, Row).Value, .Item(4, Row).Value, LSolM.Text, SMoney.Text, True) 'تحديد السعر
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)

                            Call SumNumbers()
                        End If
                        DS.Clear()
                    End If
                ElseIf Col = 6 And TextValue <> "" And Users_Check(11) Then 'Type Price Only------------------------------------
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(0, Row).Value, "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' The typed type is accepted only if it equals the item's Type1 or Type2.
                        ' Otherwise the item's default from DefType is restored.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or _
                        TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then

                            .Item(6, Row).Value = TextValue
                        Else
                            If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                                .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            Else
                                .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            End If
                        End If
                        .Item(7, Row).Value = Get_UPrice(.Item(0, Row).Value, "", .Item(6, Row).Value, .Item(4, Row).Value, LSolM.Text, SMoney.Text, True) 'تحديد السعر
                        .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)

                        Call SumNumbers()
                    End If
                    DS.Clear()
                Else

                    ' Any other column, or an empty lookup entry, is stored exactly as given, with
                    ' no repricing.
                    .Item(Col, Row).Value = TextValue

                End If
            End With

        ElseIf Index = 4 Then '------Items-------
            ' Account lines: codes and names come from ACC_A rows whose Mos is 2.
            With DG4
                If Col = 0 And TextValue <> "" Then
                    ' Matching works like the goods code lookup: a substring match with escaped
                    ' quotes, and a row fill only on exactly one match.
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & " And [Mos] = 2", "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count = 1 Then
                        .Item(0, Row).Value = DS.Tables("ACC_A").Rows(0)("Code").ToString
                        .Item(1, Row).Value = DS.Tables("ACC_A").Rows(0)("Name").ToString
                    Else
                        ' DS is emptied first because Activation_FrmAL1 fills the same DS with its
                        ' own ACC_A queries.
                        DS.Clear()
                        Call Activation_FrmAL1(TextValue, "", Row)
                    End If
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" Then
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Name] like '%" & Replace(TextValue, "'", "''") & "%'" & " And [Mos] = 2", "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count = 1 Then
                        .Item(0, Row).Value = DS.Tables("ACC_A").Rows(0)("Code").ToString
                        .Item(1, Row).Value = DS.Tables("ACC_A").Rows(0)("Name").ToString
                    Else
                        DS.Clear()
                        Call Activation_FrmAL1("", TextValue, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 3 And TextValue <> "" Then
                    ' Column 3 accepts only the current captions of Type1 or Type2. Any other text
                    ' leaves both column 3 and column 5 unchanged.
                    If TextValue = Type1.Text Or TextValue = Type2.Text Then
                        .Item(3, Row).Value = TextValue
                        If TextValue = Type1.Text Then
                            ' Column 5 records which caption was chosen: 0 for Type1 and 1 for
                            ' Type2.
                            .Item(5, Row).Value = 0
                        ElseIf TextValue = Type2.Text Then
                            .Item(5, Row).Value = 1

                        End If
                    End If

                Else
                    ' Other DG4 columns take the text as given.
                    .Item(Col, Row).Value = TextValue
                End If
            End With

        End If


    End Sub
    ''' <summary>
    ''' Commits whichever overlay editor is visible for grid Index into cell (Col, Row), hides it,
    ''' and clears bDoNotEdit so grid editing can resume.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Index As Integer, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        If Index = 2 Then '----This Is For Use To The Name Of Goods----------------------
            With DG2
                If Text2.Visible Then
                    ' Under permission 11, column 6 is a lookup column, so only column 5 and
                    ' columns 7 and up are numeric. Val turns non-numeric text into 0.
                    If (Col = 5 Or Col >= 7) And Users_Check(11) Then
                        .Item(Col, Row).Value = Val(Text2.Text)
                        If Col = 5 Or Col = 7 Then
                            ' Changing quantity or unit price recomputes the total in column 8.
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        ElseIf Col = 8 And Val(.Item(5, Row).Value) <> 0 Then
                            ' Entering a total works the price backwards. Quantity 4 and total 10
                            ' with Users_Digits 2 give a unit price of 2.5. A zero quantity leaves
                            ' the price untouched to avoid dividing by zero.
                            .Item(7, Row).Value = Math.Round(Val(.Item(8, Row).Value) / Val(.Item(5, Row).Value), Users_Digits)
                        End If
                        Call SumNumbers()
                    ElseIf Col >= 5 And Not Users_Check(11) Then
                        .Item(Col, Row).Value = Val(Text2.Text)
                        If Col = 5 Or Col = 7 Then
                            .Item(8, Row).Value = Math.Round(Val(.Item(5, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        ElseIf Col = 8 And Val(.Item(5, Row).Value) <> 0 Then
                            .Item(7, Row).Value = Math.Round(Val(.Item(8, Row).Value) / Val(.Item(5, Row).Value), Users_Digits)
                        End If
                        Call SumNumbers()
                    Else
                        ' Columns 0 to 4, and column 6 under permission 11, go through the lookup
                        ' and validation in Check_Wafa.
                        Call Check_Wafa(Index, Text2.Text, Col, Row)
                    End If
                    ' The editor is hidden only after its text has been used, since Check_Wafa
                    ' receives Text2.Text.
                    Text2.Visible = False
                ElseIf ACombo2.Visible Then
                    ' Combo box entries are always routed through Check_Wafa, never stored as
                    ' numbers.
                    Call Check_Wafa(Index, ACombo2.Text, Col, Row)
                    ACombo2.Visible = False
                End If
                bDoNotEdit = False

            End With
        ElseIf Index = 4 Then

            With DG4
                If Text4.Visible Then
                    ' In DG4 only column 4 is numeric. Codes, names and the column 3 type are
                    ' checked by Check_Wafa.
                    If Col = 4 Then
                        .Item(Col, Row).Value = Val(Text4.Text)
                    Else
                        Call Check_Wafa(Index, Text4.Text, Col, Row)
                    End If
                    Text4.Visible = False
                ElseIf ACombo4.Visible Then
                    Call Check_Wafa(Index, ACombo4.Text, Col, Row)
                    ACombo4.Visible = False
                End If
                bDoNotEdit = False

            End With

        End If
    End Sub

    ''' <summary>
    ''' Opens an overlay editor on the current cell of DG2 or DG4. A = 1 uses the combo box and A =
    ''' 2 the text box; any other A records the position without showing an editor.
    ''' </summary>
    Private Sub Activation_Item(ByVal Index As Integer, ByVal A As Byte)
        On Error Resume Next
        ' The flag stays set until PSetCellValue clears it after the value is committed.
        bDoNotEdit = True
        If Index = 2 Then 'Name Of Item --------------
            ' LastRow and LastCol record the cell being edited, even if the grid's current cell
            ' changes while the editor is open.
            LastRow = DG2.CurrentCell.RowIndex
            LastCol = DG2.CurrentCell.ColumnIndex
            If A = 1 Then
                With DG2.CurrentCell
                    ' The cell rectangle is relative to the grid and clipped to its visible part.
                    ' Adding DG2.Left and Top converts it to coordinates of the grid's container.
                    Dim R As Rectangle = DG2.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)

                    ' Only columns 2, 3, 4 and 6 (under permission 11) set a limit. Other columns
                    ' keep whatever MaxLength the combo box had from its last use.
                    If LastCol = 2 Or LastCol = 3 Then
                        ACombo2.MaxLength = 50
                    ElseIf LastCol = 4 Then
                        ACombo2.MaxLength = 25
                    ElseIf LastCol = 6 And Users_Check(11) Then
                        ACombo2.MaxLength = 10
                    End If

                    ACombo2.Size = DG2.CurrentCell.Size
                    ACombo2.Left = R.Left + DG2.Left
                    ACombo2.Top = R.Top + DG2.Top
                    ACombo2.BackColor = DG2.CurrentCell.Style.BackColor
                    ACombo2.ForeColor = DG2.CurrentCell.Style.ForeColor
                    ACombo2.Visible = True
                    ACombo2.Focus()
                End With
            ElseIf A = 2 Then
                With DG2.CurrentCell
                    Dim R As Rectangle = DG2.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)

                    ' The code column allows 20 characters and the name column 50. Every other
                    ' column, the numeric ones included, allows 12.
                    If LastCol = 0 Then
                        Text2.MaxLength = 20
                    ElseIf LastCol = 1 Then
                        Text2.MaxLength = 50
                    Else
                        Text2.MaxLength = 12
                    End If

                    Text2.Size = DG2.CurrentCell.Size
                    Text2.Left = R.Left + DG2.Left
                    Text2.Top = R.Top + DG2.Top
                    Text2.BackColor = DG2.CurrentCell.Style.BackColor
                    Text2.ForeColor = DG2.CurrentCell.Style.ForeColor
                    Text2.Visible = True
                    Text2.Focus()
                End With
            End If
        ElseIf Index = 4 Then
            LastRow = DG4.CurrentCell.RowIndex
            LastCol = DG4.CurrentCell.ColumnIndex
            If A = 1 Then
                With DG4.CurrentCell
                    Dim R As Rectangle = DG4.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)

                    ' Only column 3, the type, sets a combo limit in DG4.
                    If LastCol = 3 Then
                        ACombo4.MaxLength = 10
                    End If

                    ACombo4.Size = DG4.CurrentCell.Size
                    ACombo4.Left = R.Left + DG4.Left
                    ACombo4.Top = R.Top + DG4.Top
                    ACombo4.BackColor = DG4.CurrentCell.Style.BackColor
                    ACombo4.ForeColor = DG4.CurrentCell.Style.ForeColor
                    ACombo4.Visible = True
                    ACombo4.Focus()
                End With
            ElseIf A = 2 Then
                With DG4.CurrentCell
                    Dim R As Rectangle = DG4.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)

                    If LastCol = 0 Then
                        Text4.MaxLength = 20
                    ElseIf LastCol = 1 Then
                        Text4.MaxLength = 50
                    ElseIf LastCol = 2 Then
                        Text4.MaxLength = 50
                    Else
                        Text4.MaxLength = 12
                    End If

                    Text4.Size = DG4.CurrentCell.Size
                    Text4.Left = R.Left + DG4.Left
                    Text4.Top = R.Top + DG4.Top
                    Text4.BackColor = DG4.CurrentCell.Style.BackColor
                    Text4.ForeColor = DG4.CurrentCell.Style.ForeColor
                    Text4.Visible = True
                    Text4.Focus()
                End With
            End If
        End If


    End Sub

    ''' <summary>
    ''' Lets the user pick accounts for DG4 when Users_CheckL(1) is true. The first chosen account
    ''' overwrites the current row, and each further one is inserted below it.
    ''' </summary>
    Private Sub Activation_FrmAL1(ByVal ttCode As String, ByVal ttName As String, ByVal Row As Integer)
        On Error Resume Next
        If Users_CheckL(1) = True Then
            Dim D As New FrmALE1
            Dim J As Integer
            ' Exactly one of ttCode or ttName is non-empty when called from Check_Wafa. Both are
            ' stored before the dialog is shown.
            tCode = ttCode
            tName = ttName
            ' i receives the DialogResult as an integer: 6 is Yes and 1 is OK.
            i = D.ShowDialog(Me)
            ' Yes transfers every account marked with SSelect = 'X', in code order.
            If i = 6 Then   'All نقل الكل --------------------------------
                ' The target row is taken from the grid's current row, overriding the Row
                ' argument.
                Row = DG4.CurrentRow.Index
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [SSelect] = 'X' Order By [Code]", "ACC_A", DS)
                For J = 1 To DS.Tables("ACC_A").Rows.Count
                    ' Each further account gets a new row below, so no row under it is overwritten.
                    If J > 1 Then Row = Row + 1 : DG4.Rows.Insert(Row)
                    DG4.Item(0, Row).Value = DS.Tables("ACC_A").Rows(J - 1)("Code").ToString
                    DG4.Item(1, Row).Value = DS.Tables("ACC_A").Rows(J - 1)("Name").ToString
                    ' DoEvents lets the grid repaint while many rows are being inserted.
                    System.Windows.Forms.Application.DoEvents()
                Next
                DS.Clear()
            ElseIf i = 1 Then
                ' i is reused here to count the accounts found.
                i = 0
                Row = DG4.CurrentRow.Index
                ' OK transfers only the rows selected in the dialog's grid. Column 0 of each row
                ' is used as the account's Number.
                For Each O As DataGridViewRow In D.DG.SelectedRows
                    ' Number is placed in the SQL without quotes, so column 0 must hold a numeric
                    ' value. A selected row with no matching account is skipped and does not use
                    ' up a grid row.
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Number] = " & D.DG.Item(0, O.Index).Value, "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        i = i + 1
                        If i > 1 Then Row = Row + 1 : DG4.Rows.Insert(Row)
                        DG4.Item(0, Row).Value = DS.Tables("ACC_A").Rows(0)("Code").ToString
                        DG4.Item(1, Row).Value = DS.Tables("ACC_A").Rows(0)("Name").ToString
                        System.Windows.Forms.Application.DoEvents()
                    End If
                    DS.Clear()
                Next
            End If
            ' The dialog is disposed on every path, whichever button closed it.
            D.Dispose()
        End If
    End Sub

End Class
