' Edits the grid DG through overlay editors and turns a typed value into a filled line.
' Activation_Item places ACombo1, Text1 or TDate over the current cell and raises bDoNotEdit.
' PSetCellValue later reads the visible editor, stores its value or passes it to Check_Wafa, hides
' the editor and lowers bDoNotEdit. Check_Wafa looks the value up in Stock_W, Stock_A or Stock_C
' through the shared DataSet DS, fills the line's cells and calls SumNumbers or Sum_Qty. When a
' code, name or serial lookup finds no usable match, it calls Activation_FrmAL6.
Partial Public Class FrmSNA42
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Interprets TextValue typed into column Col of row Row; the branch depends on the column and
    ''' on whether column 1 already holds a code. And does not short-circuit, so every condition in
    ''' a test is evaluated. An unset code cell compares equal to "" because VB treats Nothing as an
    ''' empty string in comparisons.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Any run-time error jumps to the handler at the end, which clears DS and shows the
        ' message; cells already written keep their new values.
        On Error GoTo Check_Wafa_Err
        Dim MyBool As Boolean
        With DG
            If Col = 0 And TextValue <> "" And .Item(1, Row).Value = "" Then
                ' Single quotes are doubled before the text goes into the SQL literal, so text
                ' containing ' still forms one literal.
                Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                ' A group typed with no code is kept only when Stock_W has that name; otherwise
                ' the cell is left unchanged.
                If DS.Tables("Stock_W").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 0 And TextValue <> "" And .Item(1, Row).Value <> "" Then
                ' Once a code exists, the typed group is ignored and the group is reset to the one
                ' stored for that code in Stock_A.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(1, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" Then
                ' The code search is a substring match, so typing 12 finds both A12 and 120.
                ' SSP(1) is appended to the WHERE clause.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                ' Only a single hit fills the row. Zero or several hits go to Activation_FrmAL6
                ' below, with the typed text as its first argument.
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' In the flag 11 layout, the type goes to column 8, the serial to 3, Mensure
                    ' to 5, Color to 6 and the quantity to 7.
                    If Users_Check(11) = True Then
                        ' DefType text is compared to True, so VB converts it to Boolean. A true
                        ' value picks Type1 and Serial1; anything else picks Type2 and Serial2.
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        ' The quantity defaults to 1 only when column 7 is empty, zero or
                        ' non-numeric (Val returns 0), so a quantity already entered is kept.
                        If Val(.Item(7, Row).Value) = 0 Then
                            .Item(7, Row).Value = 1
                        End If
                        ' The price is looked up for the code and the chosen type, passing
                        ' Users_PurPrice, Users_SolM and Users_Money.
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", .Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        ' The total is quantity times price, rounded to Users_Digits places:
                        ' quantity 4 at 1.25 gives 5.
                        .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    Else
                        ' In the second layout, the serial goes to column 3, Mensure to 4 and
                        ' Color to 5. Column 6 is a count (default 1), column 7 is NumType, and
                        ' column 8 is column 6 × column 7.
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(6, Row).Value) = 0 Then
                            .Item(6, Row).Value = 1
                        End If
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        ' With 2 in column 6 and NumType 12, column 8 becomes 24. The total below
                        ' multiplies that 24 by the price, so at 0.5 it is 12.
                        .Item(8, Row).Value = Math.Round(Val(.Item(6, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        ' In this layout the price is taken for Type1 whatever DefType says.
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        ' Column 8 passed to Read_KG holds the computed quantity in this layout.
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    End If
                    ' Totals are recomputed once the row is filled.
                    Call SumNumbers()
                Else
                    DS.Clear()
                    ' Activation_FrmAL6 gets the typed code, an empty name, the row's current
                    ' group and the row index.
                    Call Activation_FrmAL6(TextValue, "", .Item(0, Row).Value, Row)
                End If
                ' DS is emptied at the end of this branch whether or not a match filled the row.
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" And .Item(1, Row).Value = "" Then
                ' The name search matches NameA or NameE as a substring and runs only while the
                ' row has no code. Like the code search, it fills only on exactly one hit.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' Same fill as the code branch above, column for column.
                    If Users_Check(11) = True Then
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then
                            .Item(7, Row).Value = 1
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", .Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(6, Row).Value) = 0 Then
                            .Item(6, Row).Value = 1
                        End If
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        .Item(8, Row).Value = Math.Round(Val(.Item(6, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    End If
                    Call SumNumbers()
                Else
                    DS.Clear()
                    ' Here the typed text is passed as the second argument, with the code empty.
                    Call Activation_FrmAL6("", TextValue, .Item(0, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(1, Row).Value = "" Then
                ' MyBool picks Type1 (True) or Type2 (False) when the typed text matched neither
                ' stored serial.
                MyBool = True
                ' The serial search is an exact match on Serial1 or Serial2, not a substring
                ' match.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    ' With no serial match, the text is tried as a Color in Stock_C, and a hit
                    ' reloads Stock_A with that colour row's Code.
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        ' A Stock_C Type of "1" switches the later type choice to Type2.
                        If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then
                            MyBool = False
                        End If
                    End If
                End If
                ' Unlike the code and name searches, any number of hits fills the row, using the
                ' first one.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The matched serial decides the type: Serial1 gives Type1 and Serial2
                        ' gives Type2. A colour match keeps the typed text as the serial and uses
                        ' MyBool.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            .Item(3, Row).Value = TextValue
                            If MyBool = True Then
                                .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            Else
                                .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            End If
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then
                            .Item(7, Row).Value = 1
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", .Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    Else
                        ' The second layout records the matched serial the same way but sets no
                        ' type; pricing below uses Type1.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            .Item(3, Row).Value = TextValue
                        End If
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(6, Row).Value) = 0 Then
                            .Item(6, Row).Value = 1
                        End If
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        .Item(8, Row).Value = Math.Round(Val(.Item(6, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    End If
                    Call SumNumbers()
                Else
                    DS.Clear()
                    ' Neither a serial nor a colour matched, so the hand-off gets an empty code
                    ' and name.
                    Call Activation_FrmAL6("", "", .Item(0, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 8 And TextValue <> "" And .Item(1, Row).Value <> "" And Users_Check(11) Then
                ' A new type in the flag 11 layout, with a code present, is checked against the
                ' item's two stored types.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(1, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' A type other than Type1 or Type2 is replaced by the DefType default; for
                    ' example, an unknown type falls back to Type1 when DefType is true.
                    If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                        .Item(8, Row).Value = TextValue
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                    ' Price, total and column 14 are recomputed for the new type, using the
                    ' existing quantity in column 7.
                    .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", .Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                    .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    Call SumNumbers()
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And Not TextValue.IndexOf("*") = -1 And Val(.Item(7, Row).Value) = 0 And Users_Check(11) Then
                ' An expression such as 3*4 in the note column sets the quantity from it, but only
                ' while the quantity is still 0.
                .Item(Col, Row).Value = TextValue
                ' Val reads the leading number and stops at '*', and the text after the first '*'
                ' gives the second factor, so "3*4" yields 3 × 4 = 12.
                .Item(7, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                ' Sum_Qty then runs for column 7 of this row.
                Call Sum_Qty(7, Row)
            Else
                ' Any other column or condition stores the text unchanged, with no lookup.
                .Item(Col, Row).Value = TextValue
            End If
        End With
        Exit Sub
Check_Wafa_Err:
        ' DS is emptied here as on the normal paths, before the error text is shown.
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

    ''' <summary>
    ''' Commits the overlay editor that is visible, checking Text1, then TDate, then ACombo1, so
    ''' only the first visible one is committed.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible = True Then
                ' Quantity columns take the numeric value of the text and go to Sum_Qty without a
                ' lookup: Val("5x") is 5 and "abc" is 0. That means column 7 with flag 11, or
                ' columns 6 to 8 without it.
                If Col = 7 And Users_Check(11) Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Call Sum_Qty(Col, Row)
                ElseIf Col >= 6 And Col <= 8 And Users_Check(11) = False Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Call Sum_Qty(Col, Row)
                Else
                    ' Any other Text1 column goes through Check_Wafa.
                    Call Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                ' Dates are stored as yyyy/MM/dd text, the same format Ref writes.
                .Item(Col, Row).Value = Format(TDate.Value, "yyyy/MM/dd")
                TDate.Visible = False
            ElseIf ACombo1.Visible = True Then
                Call Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            ' bDoNotEdit is lowered whether or not an editor was visible, ending the edit raised
            ' in Activation_Item.
            bDoNotEdit = False
        End With
    End Sub

    ''' <summary>
    ''' Opens an overlay editor on the current cell: A = 1 opens ACombo1, 2 opens Text1 and 3 opens
    ''' TDate. Other values only record the cell and raise bDoNotEdit.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        Dim Rect As System.Drawing.Rectangle
        Dim Cel As System.Windows.Forms.DataGridViewCell
        ' Raised here and lowered in PSetCellValue; LastRow and LastCol record the cell being
        ' edited.
        bDoNotEdit = True
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            Cel = DG.CurrentCell
            Rect = DG.GetCellDisplayRectangle(Cel.ColumnIndex, Cel.RowIndex, True)
            ' Combo length limits depend on the column and the layout; a column with no branch
            ' keeps the combo's previous MaxLength.
            If LastCol = 4 And Users_Check(11) Then
                ACombo1.MaxLength = 30
            ElseIf (LastCol = 5 Or LastCol = 6) And Users_Check(11) Then
                ACombo1.MaxLength = 50
            ElseIf (LastCol = 4 Or LastCol = 5) And Users_Check(11) = False Then
                ACombo1.MaxLength = 50
            ElseIf LastCol = 8 And Users_Check(11) Then
                ACombo1.MaxLength = 10
            End If
            ACombo1.Size = DG.CurrentCell.Size
            ' Left mirrors the cell across the grid's width, measuring from the right. A grid 800
            ' wide at Left 10, with a cell 100 wide at Rect.Left 50, puts the editor at 660. Top
            ' offsets the cell by the grid's Top.
            ACombo1.Left = (DG.Width - Rect.Width) - Rect.Left + DG.Left
            ACombo1.Top = Rect.Top + DG.Top
            ACombo1.BackColor = DG.CurrentCell.Style.BackColor
            ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
            ACombo1.Visible = True
            ACombo1.Focus()
        ElseIf A = 2 Then
            Cel = DG.CurrentCell
            Rect = DG.GetCellDisplayRectangle(Cel.ColumnIndex, Cel.RowIndex, True)
            ' Text limits are 20 for column 1, 50 for columns 2 and 9, 30 for column 3 and 12 for
            ' every other column.
            If LastCol = 1 Then
                Text1.MaxLength = 20
            ElseIf LastCol = 2 Or LastCol = 9 Then
                Text1.MaxLength = 50
            ElseIf LastCol = 3 Then
                Text1.MaxLength = 30
            Else
                Text1.MaxLength = 12
            End If
            Text1.Size = DG.CurrentCell.Size
            Text1.Left = (DG.Width - Rect.Width) - Rect.Left + DG.Left
            Text1.Top = Rect.Top + DG.Top
            Text1.BackColor = DG.CurrentCell.Style.BackColor
            Text1.ForeColor = DG.CurrentCell.Style.ForeColor
            Text1.Visible = True
            Text1.Focus()
        ElseIf A = 3 Then
            Cel = DG.CurrentCell
            Rect = DG.GetCellDisplayRectangle(Cel.ColumnIndex, Cel.RowIndex, True)
            ' The date picker is sized and placed with the same arithmetic as the other editors.
            TDate.Size = DG.CurrentCell.Size
            TDate.Left = (DG.Width - Rect.Width) - Rect.Left + DG.Left
            TDate.Top = Rect.Top + DG.Top
            TDate.BackColor = DG.CurrentCell.Style.BackColor
            TDate.ForeColor = DG.CurrentCell.Style.ForeColor
            TDate.Visible = True
            TDate.Focus()
        End If
    End Sub
End Class
