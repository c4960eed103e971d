' Handles in-place editing of the item grid DG for a stock transfer form. Activation_Item places
' an editor (ACombo1, Text1 or TDate) over the current cell, records that cell in LastRow and
' LastCol, and sets bDoNotEdit. PSetCellValue later takes the value from whichever editor is
' visible. It either stores a number directly or passes the text to Check_Wafa. Check_Wafa looks
' the value up in the stock tables through the shared DataSet DS and fills the rest of the row. It
' clears DS after each lookup. Users_Check(11) switches between two column layouts for serial,
' type, quantity and totals.
Partial Public Class FrmSNE41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dispatches on the edited column. Each lookup branch queries one table into DS, fills the row
    ''' only on a match, and ends with DS.Clear() so the next call starts with empty tables. When
    ''' the text is empty, no branch matches, so the final Else writes the empty text into the cell.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error GoTo Check_Wafa_Err
        ' Stays False except in the column 4 branch, where it starts True. It becomes False only
        ' when a Stock_C colour match has Type "1"; the Type2 value is then chosen instead of
        ' Type1.
        Dim WillMens As Boolean
        With Me.DG
            ' Column 0 accepts only a name that exists exactly in Stock_V. If there is no match,
            ' the cell keeps its previous value rather than taking the typed text.
            If Col = 0 And TextValue <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then
                    .Item(1, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value, "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                End If
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' The code is searched with LIKE '%text%', so typing "12" matches both "A12" and
                ' "123". The row is filled only when exactly one item matches. Zero or several
                ' matches open Activation_FrmAL6 with the text as the code filter.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' The source stock in column 0 defaults to Users_Stock only when it is blank.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    ' With Users_Check(11) set, column 9 holds the type, 4 the serial, 6 Mensure,
                    ' 7 Color, 8 the quantity, 14 the unit price, 15 the total and 16 the Read_KG
                    ' result. Otherwise 5 and 6 hold Mensure and Color, 7 the quantity, 8 NumType
                    ' and 9 the count.
                    If Users_Check(11) = True Then
                        ' When DefType reads as True, the first type/serial pair (Type1, Serial1)
                        ' is used; otherwise the second pair is used.
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' Quantity is set to 1 only when the cell is blank or zero, so
                        ' re-selecting an item keeps an entered quantity. For example, quantity 3
                        ' and unit price 2.5 give a total of 7.5 after rounding to Users_Digits.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        ' The price is looked up for the type just written to column 9, so it
                        ' follows the Type1/Type2 choice above.
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        ' Count = quantity × NumType. For example, 2 × 12 gives 24, and the total
                        ' is then 24 × unit price. In this layout the price always uses Type1.
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    ' The destination stock in column 10 defaults to Users_Stock in the same way
                    ' as the source stock.
                    If .Item(10, Row).Value = "" Then .Item(10, Row).Value = Users_Stock
                    ' Totals are recomputed after every row that is filled from the item record.
                    Call SumNumbers()
                Else
                    ' DS is emptied before the picker opens, so no stale Stock_A rows stay in the
                    ' shared DataSet.
                    DS.Clear()
                    Call Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Searches both NameA and NameE with LIKE, and only while the row has no code. A
                ' single match fills the row exactly as the code branch does; otherwise the picker
                ' gets the text as the name filter.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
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
                WillMens = True
                ' Serial search is an exact match on Serial1 or Serial2. Unlike the code and name
                ' branches, any number of matches is accepted and the first row is used.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    ' Fallback: the text is treated as a Stock_C colour. The item is then loaded
                    ' by the Code on that colour row, and Stock_A is refilled in DS.
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then WillMens = False
                    End If
                End If
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The matched serial decides the type: Serial1 gives Type1 and Serial2
                        ' gives Type2. A colour hit keeps the typed text as the serial, and
                        ' WillMens picks the type.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If WillMens = True Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            End If
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Else
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(15, Row).Value = Math.Round(Val(.Item(9, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                        .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    If .Item(10, Row).Value = "" Then .Item(10, Row).Value = Users_Stock
                    Call SumNumbers()
                Else
                    DS.Clear()
                    ' When neither serial nor colour matches, the picker opens with empty code and
                    ' name filters.
                    Call Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value, "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If
                    End If
                    If .Item(10, Row).Value = "" Then .Item(10, Row).Value = Users_Stock
                    .Item(14, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                    ' The total is repriced from the existing quantity in column 8, because only
                    ' the type changed.
                    .Item(15, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(14, Row).Value), Users_Digits)
                    .Item(16, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call SumNumbers()
                End If
                DS.Clear()
            ElseIf Col = 11 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                .Item(Col, Row).Value = TextValue
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Call Sum_Qty(8, Row)
            Else
                ' Every other column, and any empty text, is stored unchanged.
                .Item(Col, Row).Value = TextValue
            End If
        End With
        Exit Sub
Check_Wafa_Err:
        ' The handler clears DS so a failed lookup leaves no partial tables for the next call.
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub
    ''' <summary>
    ''' Commits the editor value into DS at (Col, Row). Text1 is checked first, then TDate, then
    ''' ACombo1, and only the first visible editor is used.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With Me.DG
            If Me.Text1.Visible = True Then
                ' Numeric columns skip Check_Wafa. Val turns "2.5kg" into 2.5 and non-numeric text
                ' into 0, and Sum_Qty then recalculates from that column.
                If Col = 8 And Users_Check(11) = True Then
                    .Item(Col, Row).Value = Val(Me.Text1.Text)
                    Call Sum_Qty(Col, Row)
                ElseIf Col >= 7 And Col <= 9 And Users_Check(11) = False Then
                    .Item(Col, Row).Value = Val(Me.Text1.Text)
                    Call Sum_Qty(Col, Row)
                Else
                    Call Check_Wafa(Me.Text1.Text, Col, Row)
                End If
                Me.Text1.Visible = False
            ElseIf Me.TDate.Visible = True Then
                ' Date cells hold text in dd/MM/yyyy form, not a DateTime value.
                .Item(Col, Row).Value = Format(Me.TDate.Value, "dd/MM/yyyy")
                Me.TDate.Visible = False
            ElseIf Me.ACombo1.Visible = True Then
                Call Check_Wafa(Me.ACombo1.Text, Col, Row)
                Me.ACombo1.Visible = False
            End If
            ' Clears the flag set in Activation_Item. With On Error Resume Next, this line still
            ' runs even if an earlier step failed.
            Me.bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' A selects the editor: 1 is ACombo1, 2 is Text1 and 3 is TDate. Any other value only sets
    ''' bDoNotEdit and records LastRow and LastCol. The editor is placed at the cell's display
    ''' rectangle offset by the grid's Left and Top, and takes the cell's size and colours.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Me.bDoNotEdit = True
        Me.LastRow = Me.DG.CurrentCell.RowIndex
        Me.LastCol = Me.DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With Me.DG.CurrentCell
                Dim Rectangle1 As Rectangle = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Columns not listed here leave ACombo1.MaxLength at whatever value the previous
                ' activation set.
                If Me.LastCol = 0 Or Me.LastCol = 1 Or Me.LastCol = 10 Then
                    Me.ACombo1.MaxLength = 50
                ElseIf Me.LastCol = 5 And Users_Check(11) = True Then
                    Me.ACombo1.MaxLength = 30
                ElseIf (Me.LastCol = 6 Or Me.LastCol = 7) And Users_Check(11) = True Then
                    Me.ACombo1.MaxLength = 50
                ElseIf (Me.LastCol = 5 Or Me.LastCol = 6) And Users_Check(11) = False Then
                    Me.ACombo1.MaxLength = 50
                ElseIf Me.LastCol = 9 And Users_Check(11) = True Then
                    Me.ACombo1.MaxLength = 10
                End If
                Me.ACombo1.Size = Me.DG.CurrentCell.Size
                Me.ACombo1.Left = Rectangle1.Left + Me.DG.Left
                Me.ACombo1.Top = Rectangle1.Top + Me.DG.Top
                Me.ACombo1.BackColor = Me.DG.CurrentCell.Style.BackColor
                Me.ACombo1.ForeColor = Me.DG.CurrentCell.Style.ForeColor
                Me.ACombo1.Visible = True
                Me.ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With Me.DG.CurrentCell
                Dim Rectangle2 As Rectangle = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' Text1 limits are 20 for the code, 50 for the name and column 11, 30 for the
                ' serial, and 12 for every other column.
                If Me.LastCol = 2 Then
                    Me.Text1.MaxLength = 20
                ElseIf Me.LastCol = 3 Or Me.LastCol = 11 Then
                    Me.Text1.MaxLength = 50
                ElseIf Me.LastCol = 4 Then
                    Me.Text1.MaxLength = 30
                Else
                    Me.Text1.MaxLength = 12
                End If
                Me.Text1.Size = Me.DG.CurrentCell.Size
                Me.Text1.Left = Rectangle2.Left + Me.DG.Left
                Me.Text1.Top = Rectangle2.Top + Me.DG.Top
                Me.Text1.BackColor = Me.DG.CurrentCell.Style.BackColor
                Me.Text1.ForeColor = Me.DG.CurrentCell.Style.ForeColor
                Me.Text1.Visible = True
                Me.Text1.Focus()
            End With
        ElseIf A = 3 Then
            With Me.DG.CurrentCell
                Dim Rectangle3 As Rectangle = Me.DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                Me.TDate.Size = Me.DG.CurrentCell.Size
                Me.TDate.Left = Rectangle3.Left + Me.DG.Left
                Me.TDate.Top = Rectangle3.Top + Me.DG.Top
                Me.TDate.BackColor = Me.DG.CurrentCell.Style.BackColor
                Me.TDate.ForeColor = Me.DG.CurrentCell.Style.ForeColor
                Me.TDate.Visible = True
                Me.TDate.Focus()
            End With
        End If
    End Sub
End Class
