' Turns text typed into the item grid DG into a completed line. Activation_Item places one of
' three overlay editors (ACombo1, Text1 or TDate) over the current cell and sets bDoNotEdit.
' PSetCellValue later reads whichever editor is visible and either stores a number directly or
' hands the text to Check_Wafa. Check_Wafa looks the text up in Stock_W, Stock_A or Stock_C
' through the shared DataSet DS, fills the row from the first matching item and calls SumNumbers.
' Users_Check(11) selects between two column layouts, so the same item data lands in different
' columns depending on that flag.
Imports ADODB
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE42
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Dispatches on the edited column. Every lookup branch requires non-empty text, so empty text,
    ''' and any column without a branch, falls through to the final Else and is stored unchanged.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error GoTo Check_Wafa_Err
        ' Doubles single quotes so text containing an apostrophe stays inside the quoted SQL
        ' literal. TextValue itself stays unescaped for the cell and for comparisons.
        Dim SqlValue As String = Replace(TextValue, "'", "''")
        With DG
            ' Group typed on a row with no code: the text is stored only if a Stock_W row has
            ' exactly that name. Otherwise the cell keeps its previous value.
            If Col = 0 And TextValue <> "" And .Item(1, Row).Value = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlValue & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then .Item(0, Row).Value = TextValue
                ' DS.Clear empties every table in the shared DataSet, so the next Read_To_DataSet
                ' call here or in SS_Save starts from no rows.
                DS.Clear()
            ElseIf Col = 0 And TextValue <> "" And .Item(1, Row).Value <> "" Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(1, Row).Value & ""), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" Then
                ' Partial code match: LIKE with wildcards on both sides plus the SSP(1) condition.
                ' The row is filled only on exactly one match. For example, 'A1' matching both
                ' 'A10' and 'A11' gives two rows and goes to Activation_FrmAL6 instead.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlValue & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    ' In the Users_Check(11) layout, column 8 holds the type, 5 the unit, 6 the
                    ' colour and 7 the quantity. In the other layout, 4 and 5 hold unit and
                    ' colour, 6 the quantity, 7 NumType and 8 the computed quantity.
                    If Users_Check(11) Then
                        ' DefType chooses the default type/serial pair. Its text must convert to
                        ' Boolean ('True', 'False' or a number); otherwise the cast throws and
                        ' control jumps to Check_Wafa_Err.
                        If CType(DS.Tables("Stock_A").Rows(0)("DefType").ToString, Boolean) Then
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' A missing or zero quantity becomes 1, so a freshly picked item does not
                        ' get a zero total.
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        ' The price depends on the type just written to column 8, so the type must
                        ' be set before this call.
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", .Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        ' Total is quantity times unit price, rounded to Users_Digits. For
                        ' example, quantity 3 and price 2.5 give 7.5.
                        .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    Else
                        If CType(DS.Tables("Stock_A").Rows(0)("DefType").ToString, Boolean) Then
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(6, Row).Value) = 0 Then .Item(6, Row).Value = 1
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        ' Column 8 becomes quantity times NumType, for example 3 and 12 give 36.
                        ' The total on the line after the price multiplies this figure, not the
                        ' raw quantity, by the unit price.
                        .Item(8, Row).Value = Math.Round(Val(.Item(6, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        ' In this layout the price is always looked up with Type1, whatever
                        ' DefType says.
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    End If
                    SumNumbers()
                Else
                    ' With zero or several matches, DS is cleared and the typed code is passed as
                    ' the first argument to Activation_FrmAL6, together with the row's group and
                    ' index.
                    DS.Clear()
                    Call Activation_FrmAL6(TextValue, "", .Item(0, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" And .Item(1, Row).Value = "" Then
                ' Name search matches either NameA or NameE. This branch only runs while the row
                ' has no code; editing the name of a coded row goes to the final Else and just
                ' stores the text.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlValue & "%' Or [NameE] like '%" & SqlValue & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) Then
                        If CType(DS.Tables("Stock_A").Rows(0)("DefType").ToString, Boolean) Then
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", .Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    Else
                        If CType(DS.Tables("Stock_A").Rows(0)("DefType").ToString, Boolean) Then
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(6, Row).Value) = 0 Then .Item(6, Row).Value = 1
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        .Item(8, Row).Value = Math.Round(Val(.Item(6, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    End If
                    SumNumbers()
                Else
                    DS.Clear()
                    ' Here the typed text goes in the second argument, and the first is empty.
                    Call Activation_FrmAL6("", TextValue, .Item(0, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(1, Row).Value = "" Then
                Dim DefType2 As Boolean = True
                ' Serial lookup is exact on either serial field. When nothing matches, the text is
                ' tried as a colour in Stock_C and, if found, the item is reloaded by that Stock_C
                ' row's Code.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlValue & "' Or [Serial2] = '" & SqlValue & "')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlValue & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & DS.Tables("Stock_C").Rows(0)("Code").ToString & "'" & SSP(1), "Stock_A", DS)
                        ' A Stock_C row with Type '1' makes the fallback use Type2 instead of
                        ' Type1. DefType2 only matters when the text matches neither serial.
                        If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then DefType2 = False
                    End If
                End If
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    .Item(0, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) Then
                        ' The matched serial decides the type: Serial1 gives Type1 and Serial2
                        ' gives Type2. Any other text (a colour match) is kept as the serial, with
                        ' the type chosen by DefType2.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            .Item(3, Row).Value = TextValue
                            If DefType2 Then
                                .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            Else
                                .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            End If
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", .Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    Else
                        ' Same serial choice as above, without a type column in this layout.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            .Item(3, Row).Value = TextValue
                        End If
                        .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(6, Row).Value) = 0 Then .Item(6, Row).Value = 1
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        .Item(8, Row).Value = Math.Round(Val(.Item(6, Row).Value) * Val(.Item(7, Row).Value), Users_Digits)
                        .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, Users_PurPrice, Users_SolM, Users_Money, True)
                        .Item(13, Row).Value = Math.Round(Val(.Item(8, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                        .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    End If
                    SumNumbers()
                Else
                    DS.Clear()
                    ' Neither a serial nor a colour matched, so Activation_FrmAL6 is called with
                    ' both search texts empty.
                    Call Activation_FrmAL6("", "", .Item(0, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 8 And TextValue <> "" And .Item(1, Row).Value <> "" And Users_Check(11) Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(1, Row).Value & ""), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                        .Item(8, Row).Value = TextValue
                    Else
                        If CType(DS.Tables("Stock_A").Rows(0)("DefType").ToString, Boolean) Then
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        Else
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If
                    End If
                    .Item(12, Row).Value = Get_UPrice(.Item(1, Row).Value, "", .Item(8, Row).Value, Users_PurPrice, Users_SolM, Users_Money, True)
                    .Item(13, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(12, Row).Value), Users_Digits)
                    .Item(14, Row).Value = Read_KG(DS, 0, .Item(8, Row).Value)
                    SumNumbers()
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(7, Row).Value) = 0 And Users_Check(11) Then
                .Item(Col, Row).Value = TextValue
                .Item(7, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Sum_Qty(7, Row)
            Else
                ' All remaining cases, including empty text, store the text unchanged.
                .Item(Col, Row).Value = TextValue
            End If
        End With
        Exit Sub
' Clears DS so a half-filled table does not carry into the next lookup, then shows the error.
' Cells written before the failure keep their new values.
Check_Wafa_Err:
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub
    ''' <summary>
    ''' Commits the value of whichever overlay editor is visible, checking Text1, then TDate, then
    ''' ACombo1, and hides it. Quantity columns (7 in the Users_Check(11) layout, 6 to 8 in the
    ''' other) are stored as Val of the text and passed to Sum_Qty; other text goes through
    ''' Check_Wafa. With On Error Resume Next, bDoNotEdit is still reset if a step fails.
    ''' </summary>
    Private Sub PSetCellValue(ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        With DG
            If Text1.Visible Then
                If Col = 7 And Users_Check(11) Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                ElseIf Col >= 6 And Col <= 8 And Users_Check(11) = False Then
                    .Item(Col, Row).Value = Val(Text1.Text)
                    Sum_Qty(Col, Row)
                Else
                    Check_Wafa(Text1.Text, Col, Row)
                End If
                Text1.Visible = False
            ElseIf TDate.Visible = True Then
                ' Dates are stored as dd/MM/yyyy text. SS_Save later reads columns 10 and 11 back
                ' with CDate.
                .Item(Col, Row).Value = Format(TDate.Value, "dd/MM/yyyy")
                TDate.Visible = False
            ElseIf ACombo1.Visible Then
                Check_Wafa(ACombo1.Text, Col, Row)
                ACombo1.Visible = False
            End If
            bDoNotEdit = False
        End With
    End Sub
    ''' <summary>
    ''' Opens an editor over the current cell: A = 1 shows ACombo1, 2 shows Text1 and 3 shows TDate.
    ''' Any other value only sets bDoNotEdit and records the cell. bDoNotEdit stays True until
    ''' PSetCellValue clears it.
    ''' </summary>
    Private Sub Activation_Item(ByVal A As Byte)
        On Error Resume Next
        bDoNotEdit = True
        ' LastRow and LastCol record the edited cell; LastCol also drives the MaxLength choice
        ' below.
        LastRow = DG.CurrentCell.RowIndex
        LastCol = DG.CurrentCell.ColumnIndex
        If A = 1 Then
            With DG.CurrentCell
                Dim rec As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' ACombo1's MaxLength is set only for the listed columns. For any other column, it
                ' keeps the limit from its previous use.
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
                ' GetCellDisplayRectangle is relative to the grid. Adding DG.Left and DG.Top
                ' converts it to the grid's container coordinates, so the editor lines up over the
                ' cell when it shares that container.
                ACombo1.Left = rec.Left + DG.Left
                ACombo1.Top = rec.Top + DG.Top
                ACombo1.BackColor = DG.CurrentCell.Style.BackColor
                ACombo1.ForeColor = DG.CurrentCell.Style.ForeColor
                ACombo1.Visible = True
                ACombo1.Focus()
            End With
        ElseIf A = 2 Then
            With DG.CurrentCell
                Dim rec As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                If LastCol = 1 Then
                    Text1.MaxLength = 20
                ElseIf LastCol = 2 Or LastCol = 9 Then
                    Text1.MaxLength = 50
                ElseIf LastCol = 3 Then
                    Text1.MaxLength = 30
                Else
                    ' Any column not listed here, including the numeric ones, is limited to 12
                    ' characters.
                    Text1.MaxLength = 12
                End If
                Text1.Size = DG.CurrentCell.Size
                Text1.Left = rec.Left + DG.Left
                Text1.Top = rec.Top + DG.Top
                Text1.BackColor = DG.CurrentCell.Style.BackColor
                Text1.ForeColor = DG.CurrentCell.Style.ForeColor
                Text1.Visible = True
                Text1.Focus()
            End With
        ElseIf A = 3 Then
            With DG.CurrentCell
                Dim rec As Rectangle = DG.GetCellDisplayRectangle(.ColumnIndex, .RowIndex, True)
                ' The date picker takes the cell's size and colours but has no length limit to
                ' set.
                TDate.Size = DG.CurrentCell.Size
                TDate.Left = rec.Left + DG.Left
                TDate.Top = rec.Top + DG.Top
                TDate.BackColor = DG.CurrentCell.Style.BackColor
                TDate.ForeColor = DG.CurrentCell.Style.ForeColor
                TDate.Visible = True
                TDate.Focus()
            End With
        End If
    End Sub
End Class
