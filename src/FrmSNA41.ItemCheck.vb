' Handles in-place editing of DG cells through three overlay editors: Activation_Item places a
' combo box, text box or date picker over the current cell, and PSetCellValue later commits the
' editor's value and hides it. Committed text mostly goes through Check_Wafa, which looks it up in
' the stock tables Stock_V, Stock_W, Stock_A and Stock_C, fills the rest of the row from a
' matching item, prices it and calls SumNumbers, or calls Activation_FrmAL6 when no single item
' matches. The meaning of columns 4 to 9 follows Users_Check(11) throughout. bDoNotEdit is set
' True when an editor opens and False when it is committed, and the shared DataSet DS is cleared
' after each lookup.
Partial Public Class FrmSNA41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks text entered for cell (Col, Row) and either stores it, replaces it with database
    ''' values or leaves the cell unchanged. Quotes are doubled before the text goes into SQL
    ''' literals. Empty text skips every lookup and is stored as typed by the final Else.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error GoTo Check_Wafa_Err
        Dim Code_S As Boolean
        Dim SqlValue As String = Replace(TextValue, "'", "''")
        With DG
            ' Column 0 takes the text only when that name exists in Stock_V; otherwise the cell
            ' keeps its previous value.
            If Col = 0 And TextValue <> "" Then
                Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlValue & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then .Item(0, Row).Value = TextValue
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlValue & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then .Item(1, Row).Value = TextValue
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' The code is matched with LIKE and wildcards on both sides plus the SSP(1)
                ' condition; only exactly one match fills the row, so part of a code that fits two
                ' items leads to Activation_FrmAL6.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlValue & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' With flag 11 on, column 8 is the quantity, defaulting to 1, and column 9 the
                    ' unit type picked by DefType; column 15 is quantity times the Get_UPrice
                    ' price, rounded to Users_Digits.
                    If Users_Check(11) Then
                        ' DefType's text is converted to Boolean here; True selects Type1 and
                        ' Serial1, False selects Type2 and Serial2.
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
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        ' Read_KG is given DS, so it runs while the Stock_A row is still loaded
                        ' and before DS.Clear.
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        ' With flag 11 off, column 7 is the quantity and column 8 the item's
                        ' NumType; column 9 is their product, and column 15 multiplies it by the
                        ' Type1 price, e.g. 2 × 12 = 24 units at 1.5 gives 36.
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    ' An empty column 10 defaults to Users_Stock, as column 0 did above.
                    If .Item(10, Row).Value = "" Then .Item(10, Row).Value = Users_Stock
                    Call SumNumbers()
                Else
                    ' With zero or several matches, DS is cleared and the typed code, the row's
                    ' group and Row are passed to Activation_FrmAL6.
                    DS.Clear()
                    Call Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' The name is matched against both NameA and NameE, and the row is filled exactly
                ' as in the code branch, with the text passed as the second argument to
                ' Activation_FrmAL6 when no single match exists.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlValue & "%' Or [NameE] like '%" & SqlValue & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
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
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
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
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    If .Item(10, Row).Value = "" Then .Item(10, Row).Value = Users_Stock
                    Call SumNumbers()
                Else
                    DS.Clear()
                    Call Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Code_S chooses Type1 for text that matches neither Serial1 nor Serial2; it
                ' becomes False only when the Stock_C fallback record has Type "1".
                Code_S = True
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlValue & "' Or [Serial2] = '" & SqlValue & "')" & SSP(1), "Stock_A", DS)
                ' When no item carries this serial, the text is tried as a Color in Stock_C and
                ' the item is reloaded by that record's Code; if Stock_C has no row either,
                ' Stock_A stays empty and the branch ends in Activation_FrmAL6 with empty filters.
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlValue & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then Code_S = False
                    End If
                End If
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then
                        ' An exact serial brings its own type; text found only through Stock_C is
                        ' kept as typed in column 4, and its type comes from Code_S.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If Code_S Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            End If
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Else
                        ' With flag 11 off, the serial only fills column 4, and pricing always
                        ' uses Type1.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    If .Item(10, Row).Value = "" Then .Item(10, Row).Value = Users_Stock
                    Call SumNumbers()
                Else
                    DS.Clear()
                    Call Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                    End If
                    If .Item(10, Row).Value = "" Then .Item(10, Row).Value = Users_Stock
                    .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                    .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                    .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call SumNumbers()
                End If
                DS.Clear()
            ElseIf Col = 11 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) Then
                .Item(Col, Row).Value = TextValue
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Call Sum_Qty(8, Row)
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
        Exit Sub
Check_Wafa_Err:
        ' An error clears DS so a partly loaded table does not carry into the next lookup, and
        ' then shows the message.
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' Commits whichever overlay editor is visible into cell (Col, Row) and hides it; the checks
    ''' run in the order text box, date picker, combo, so only the first visible one is committed.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' Quantity columns (8 with flag 11, 7 to 9 without) store Val of the text, so
                ' "abc" becomes 0, and are recomputed by Sum_Qty without going through Check_Wafa.
                If Col = 8 And Users_Check(11) Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Call Sum_Qty(Col, Row)
                ElseIf Col >= 7 And Col <= 9 And Not Users_Check(11) Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Call Sum_Qty(Col, Row)
                Else
                    Call Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                .Item(Col, Row).Value = Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                Call Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' Resetting bDoNotEdit closes the edit that Activation_Item opened by setting it True.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' Shows the overlay editor chosen by A over the current cell, sized and coloured like that
    ''' cell, and records the cell in LastRow and LastCol.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        '1=Combo  2=Text   3=Date
        On Error Resume Next
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            Dim rect As Rectangle = DG.GetCellDisplayRectangle(DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex, True)
            ' MaxLength depends on the column; for a combo column not listed here, the length left
            ' by the previous activation stays in force.
            If LastCol = 0 Or LastCol = 1 Or LastCol = 10 Then
                ACombo1.MaxLength = 50
            ElseIf LastCol = 5 And Users_Check(11) Then
                ACombo1.MaxLength = 30
            ElseIf (LastCol = 6 Or LastCol = 7) And Users_Check(11) Then
                ACombo1.MaxLength = 50
            ElseIf (LastCol = 5 Or LastCol = 6) And Not Users_Check(11) Then
                ACombo1.MaxLength = 50
            ElseIf LastCol = 9 And Users_Check(11) Then
                ACombo1.MaxLength = 10
            End If
            ACombo1.Size = DG.CurrentCell.Size
            ' The left edge mirrors the cell across the grid width: a cell at rect.Left 100 and 80
            ' wide, in a grid 600 wide at DG.Left 10, puts the editor at 600 - 80 - 100 + 10 =
            ' 430.
            ACombo1.Left = DG.Width - rect.Width - rect.Left + DG.Left
            ACombo1.Top = rect.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            Dim rect As Rectangle = DG.GetCellDisplayRectangle(DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex, True)
            ' Code takes up to 20 characters, name and note 50, serial 30, and every other text
            ' column 12.
            If LastCol = 2 Then
                Text1.MaxLength = 20
            ElseIf LastCol = 3 Or LastCol = 11 Then
                Text1.MaxLength = 50
            ElseIf LastCol = 4 Then
                Text1.MaxLength = 30
            Else
                Text1.MaxLength = 12
            End If
            Text1.Size = DG.CurrentCell.Size
            Text1.Left = DG.Width - rect.Width - rect.Left + DG.Left
            Text1.Top = rect.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
        ElseIf A = 3 Then
            Dim rect As Rectangle = DG.GetCellDisplayRectangle(DG.CurrentCell.ColumnIndex, DG.CurrentCell.RowIndex, True)
            ' The date picker uses the same placement and colours but has no length limit.
            TDate.Size = DG.CurrentCell.Size
            TDate.Left = DG.Width - rect.Width - rect.Left + DG.Left
            TDate.Top = rect.Top + DG.Top
            TDate.BackColor = DG.CurrentCell.Style.BackColor
            TDate.ForeColor = DG.CurrentCell.Style.ForeColor
            TDate.Visible = True
            TDate.Focus()
        End If
    End Sub
End Class
