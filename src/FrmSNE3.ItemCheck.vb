Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Checks text typed or picked for cell (Col, Row) of grid Index (1 to 3) and writes the result
    ''' into that grid's row. Names, codes and serials are looked up in the stock tables, and a
    ''' usable match fills the whole row, prices it through Get_UPrice and updates the totals
    ''' through Sum_Qty. An empty TextValue never starts a lookup: it falls to the final Else and
    ''' clears the cell. Any other Index does nothing. Every lookup shares DS, which is cleared
    ''' after each one.
    ''' </summary>
    Private Sub Check_Wafa(ByVal Index As Integer, ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Any error, whether in a query, a text-to-Boolean conversion or a cell write, jumps to
        ' Check_Wafa_Error. The rest of that branch is skipped, and cells already written keep
        ' their new values.
        On Error GoTo Check_Wafa_Error
        ' Only single quotes are doubled, so the text can sit inside a quoted SQL literal. Cells
        ' always get the raw TextValue, never SqlText. In the LIKE searches below, a "%" or "_"
        ' typed by the user still acts as a wildcard.
        Dim SqlText As String = Replace(TextValue, "'", "''")
        ' The grid 1 branch. Two column layouts follow, chosen by user right 11. With it, column 9
        ' holds the type, 6 and 7 hold the Mensure and Color fields, and 8 is the count that
        ' defaults to 1. Without it, 5 and 6 hold Mensure and Color, 7 is the count, 8 is NumType
        ' and 9 is their rounded product.
        If Index = 1 Then
            With DG1
                If Col = 0 And TextValue <> "" Then
                    ' The name must equal a Stock_V Name exactly. The query's rows are then read
                    ' back from DS.Tables("Stock_V").
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText & "'", "Stock_V", DS)
                    ' The typed name is kept only when at least one row matched. Otherwise the
                    ' cell keeps its previous value and no message is shown.
                    If DS.Tables("Stock_V").Rows.Count > 0 Then
                        .Item(0, Row).Value = TextValue
                    End If
                    ' DataSet.Clear removes the rows of every table in DS, so this lookup's rows
                    ' are not seen by the next lookup that reads the same DataSet.
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' This runs only while column 2 has no code. The typed text is kept only when
                    ' Stock_W has a row with exactly that Name.
                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count > 0 Then
                        .Item(1, Row).Value = TextValue
                    End If
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                    ' Once column 2 holds a code, the typed text is ignored and column 1 is reset
                    ' to the SGroup stored for that code, so it always follows the item. Appending
                    ' "" turns an empty cell into an empty string before it is quoted. No SSP(1)
                    ' text is appended to this query.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                    Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' If the code is not found, nothing is written and column 1 keeps its old
                        ' value.
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
                    End If
                    DS.Clear()
                ElseIf Col = 2 And TextValue <> "" Then
                    ' The code search is a substring match, so typing "12" matches stored codes
                    ' such as "A12" and "120". The SSP(1) text is appended after the condition.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlText & "%'" & SSP(1), "Stock_A", DS)
                    ' Only exactly one match fills the row. Zero or several matches go to
                    ' Activation_FrmAL6 instead.
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        ' Column 0 gets Users_Stock only while it is empty, so a value already
                        ' chosen for the row is kept.
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        ' The partial text that was typed is replaced by the full stored code, so
                        ' later lookups that use column 2 see the real code.
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        ' This is the right 11 layout.
                        If Users_Check(11) = True Then
                            ' DefType's text is converted to Boolean. "True" and "False" work, and
                            ' numbers work too, with "0" giving False and any other number True.
                            ' An empty or other text raises an error and goes to Check_Wafa_Error.
                            ' For example, DefType "1" picks Type1 and Serial1.
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            ' The count is set to 1 only when its Val is 0, so a count already
                            ' entered is kept. An empty or non-numeric cell counts as 0.
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            ' This runs after column 9 is set above, so the price is looked up
                            ' with the type just chosen. The second argument is always an empty
                            ' string here.
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                            TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            ' This is the layout without right 11. There is no type column, but
                            ' DefType still chooses which serial goes into column 4.
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                            ' NumType is stored as text. The next line reads it back with Val.
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                            ' For example, count 3 with NumType "12" gives 36. Math.Round rounds
                            ' halves to even, so 5 × 0.5 = 2.5 with Users_Digits 0 gives 2, not 3.
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            ' In this layout the price always uses Type1, whatever DefType says.
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", _
                            DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        ' This runs after the count and price are written, so the totals include
                        ' the new row values.
                        Sum_Qty(Index, Col, Row)
                    Else
                        ' The rows are cleared before the hand-off, so DS holds no rows from this
                        ' search while Activation_FrmAL6 runs.
                        DS.Clear()
                        ' The typed code goes in the second argument with an empty third. The
                        ' row's current column 1 value and Row are passed along, and Index keeps
                        ' the same grid.
                        Activation_FrmAL6(Index, TextValue, "", .Item(1, Row).Value, Row)
                    End If
                    ' This also runs after Activation_FrmAL6 returns, so DS has no rows left on
                    ' either path.
                    DS.Clear()
                ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' This runs only while column 2 is empty. The text may appear anywhere in
                    ' NameA or NameE. Once a code is set, typed name text falls to the final Else
                    ' and is stored as it is.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlText & "%' Or [NameE] like '%" & SqlText & "%')" & SSP(1), "Stock_A", DS)
                    ' As with the code search, only a single match fills the row.
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        ' Column 3 is reset to the stored NameA, even when the match came through
                        ' NameE.
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        ' The fill below matches the code search step by step, in both layouts.
                        If Users_Check(11) = True Then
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                            TSale.Text, Users_SolM, Users_Money, True)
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
                            ' The same rounded product of the count and NumType as in the code
                            ' search.
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", _
                            DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        ' Totals are updated only on the single-match path.
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        ' Here the typed name goes in the third argument, where the code search
                        ' puts its text in the second.
                        Activation_FrmAL6(Index, "", TextValue, .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' BA picks the type only when the item is found through Stock_C rather than
                    ' through a serial. It stays True unless that Stock_C row has Type "1".
                    Dim BA As Boolean = True
                    ' The serial search is an exact match against either Serial1 or Serial2. It
                    ' runs only while column 2 is empty.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlText & "' Or [Serial2] = '" & SqlText & "')" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        ' When no serial matches, the text is tried as a Color value in Stock_C.
                        ' That row's Code then loads the item.
                        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlText & "'", "Stock_C", DS)
                        If DS.Tables("Stock_C").Rows.Count > 0 Then
                            ' The first Stock_A query found no rows, so after this read Stock_A
                            ' holds only this query's result. Only the first Stock_C row is used.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                            Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString(), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                            ' Any Type other than "1", including an empty one, leaves BA True.
                            If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then BA = False
                        End If
                    End If
                    ' Unlike the code and name searches, several matches are accepted here, and
                    ' the first row is used. If Stock_C had no match, Stock_A still has zero rows,
                    ' so the else path runs.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            ' The serial that was typed decides the type. A match on Serial1 gives
                            ' Type1, and a match on Serial2 gives Type2.
                            If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            Else
                                ' This is reached when the item came through Stock_C, and the
                                ' typed text is kept as the serial. For example, "X1" matches no
                                ' serial, but Stock_C maps it to a code with Type "1", so column 4
                                ' gets "X1" and column 9 gets Type2.
                                .Item(4, Row).Value = TextValue
                                If BA = True Then
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                Else
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                End If
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            ' The price uses the type just written to column 9.
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                            TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            ' Without right 11 the serial is chosen the same way, but no type is
                            ' stored.
                            If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            Else
                                ' The text found through Stock_C is kept as the serial here too.
                                .Item(4, Row).Value = TextValue
                            End If
                            .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                            ' The rounded product again, from the count and the NumType just
                            ' written.
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            ' As in the other searches, this layout always prices with Type1.
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", _
                            DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        ' Both search texts are empty here, unlike the code and name fallbacks.
                        Activation_FrmAL6(Index, "", "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                    ' This needs right 11 and a code in column 2; otherwise the text falls to the
                    ' final Else and is stored raw. The code must match exactly, and no SSP(1)
                    ' text is appended.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                    Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    ' If the code is not found, column 9 keeps its old value, and price and totals
                    ' are left as they were.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' The typed type is kept only if it is one of the item's two types.
                        ' Otherwise DefType chooses the default. For example, with Type1 "A" and
                        ' Type2 "B", typing "C" when DefType is false stores "B".
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or _
                           TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                            .Item(9, Row).Value = TextValue
                        ElseIf DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                        ' The price is looked up again for the type now in column 9, and then the
                        ' totals follow.
                        .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                    TSale.Text, Users_SolM, Users_Money, True)
                        Sum_Qty(Index, Col, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 12 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                    ' This runs only with right 11, text containing "*", and a count of 0 in
                    ' column 8, where empty counts as 0. The raw text is stored in column 12 as
                    ' well.
                    .Item(Col, Row).Value = TextValue
                    ' Val stops at the first character it cannot read, so Val("3*4") is 3, and the
                    ' text after the first "*" gives 4, so column 8 becomes 12. "2*3*4" gives 2 ×
                    ' 3 = 6, and "*4" gives 0. Only columns 12 and 8 change, and no call to
                    ' Sum_Qty follows.
                    .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Else
                    ' Every case not handled above ends here, including empty text and search
                    ' columns whose conditions failed. The raw text is stored, and no lookup or
                    ' total is run.
                    .Item(Col, Row).Value = TextValue
                End If
            End With
        ElseIf Index = 2 Then
            ' Same rules as grid 1, using DG2. Lookups still share DS.
            With DG2
                If Col = 0 And TextValue <> "" Then
                    ' The name must equal a Stock_V Name exactly, as in grid 1.
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText & "'", "Stock_V", DS)
                    If DS.Tables("Stock_V").Rows.Count > 0 Then
                        .Item(0, Row).Value = TextValue
                    End If
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count > 0 Then
                        .Item(1, Row).Value = TextValue
                    End If
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                    ' Column 1 is reset from the stored SGroup of the row's code, as in grid 1.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                    Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
                    End If
                    DS.Clear()
                ElseIf Col = 2 And TextValue <> "" Then
                    ' This is a substring code search. Only exactly one match fills the row.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlText & "%'" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            ' DefType's text is converted to Boolean, and an empty text goes to
                            ' the error handler.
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                            TSale.Text, Users_SolM, Users_Money, True)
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
                            ' The count times NumType, rounded to Users_Digits with halves to
                            ' even.
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", _
                            DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, TextValue, "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' The name search over NameA or NameE runs only while column 2 is empty.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlText & "%' Or [NameE] like '%" & SqlText & "%')" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                            TSale.Text, Users_SolM, Users_Money, True)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", _
                            DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, "", TextValue, .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Dim BA As Boolean = True
                    ' The serial search is an exact match on Serial1 or Serial2. It falls back to
                    ' Stock_C's Color when nothing matches.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlText & "' Or [Serial2] = '" & SqlText & "')" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlText & "'", "Stock_C", DS)
                        If DS.Tables("Stock_C").Rows.Count > 0 Then
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                            Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString(), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                            ' Stock_C Type "1" makes BA False, so a text matched only there gets
                            ' Type2.
                            If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then BA = False
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            Else
                                ' The typed text is kept as the serial, and BA picks the type.
                                .Item(4, Row).Value = TextValue
                                If BA = True Then
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                Else
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                End If
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                            TSale.Text, Users_SolM, Users_Money, True)
                        Else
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", _
                            DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, "", "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                    ' This is the type check, reached only with right 11 and a code already in
                    ' column 2.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                    Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' The typed type is kept only when it equals Type1 or Type2 of the row's
                        ' item.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or _
                           TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                            .Item(9, Row).Value = TextValue
                        ElseIf DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                        .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                    TSale.Text, Users_SolM, Users_Money, True)
                        Sum_Qty(Index, Col, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 12 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                    .Item(Col, Row).Value = TextValue
                    ' Column 8 becomes the product of the numbers before and after the first "*",
                    ' for example "3*4" gives 12. No call to Sum_Qty follows.
                    .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Else
                    ' Any other case stores the raw text, including empty text.
                    .Item(Col, Row).Value = TextValue
                End If
            End With
        ElseIf Index = 3 Then
            ' Same rules as grid 1, using DG3. Lookups still share DS.
            With DG3
                If Col = 0 And TextValue <> "" Then
                    ' The name must equal a Stock_V Name exactly, as in grid 1.
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText & "'", "Stock_V", DS)
                    If DS.Tables("Stock_V").Rows.Count > 0 Then
                        .Item(0, Row).Value = TextValue
                    End If
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count > 0 Then
                        .Item(1, Row).Value = TextValue
                    End If
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                    ' Once column 2 holds a code, column 1 follows that code's SGroup.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                    Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString()
                    End If
                    DS.Clear()
                ElseIf Col = 2 And TextValue <> "" Then
                    ' Substring code search. Zero or several matches go to Activation_FrmAL6 with
                    ' the typed code.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlText & "%'" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                            TSale.Text, Users_SolM, Users_Money, True)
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
                            ' The count times NumType, rounded as in grid 1.
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", _
                            DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, TextValue, "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' Name search. A single match fills the row, and column 3 is reset to NameA.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlText & "%' Or [NameE] like '%" & SqlText & "%')" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                            TSale.Text, Users_SolM, Users_Money, True)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", _
                            DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, "", TextValue, .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Dim BA As Boolean = True
                    ' Serial search. The first matching row is used, and Stock_C's Color is the
                    ' fallback.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlText & "' Or [Serial2] = '" & SqlText & "')" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlText & "'", "Stock_C", DS)
                        If DS.Tables("Stock_C").Rows.Count > 0 Then
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                            Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString(), "'", "''") & "'" & SSP(1), "Stock_A", DS)
                            If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then BA = False
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) = True Then
                            If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            Else
                                ' Reached only through the Stock_C path. The typed text is kept as
                                ' the serial.
                                .Item(4, Row).Value = TextValue
                                If BA = True Then
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                Else
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                End If
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                            TSale.Text, Users_SolM, Users_Money, True)
                        Else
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", _
                            DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, "", "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                    ' The type check looks up the row's code exactly, without SSP(1).
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                                    Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or _
                           TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                            .Item(9, Row).Value = TextValue
                        ElseIf DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                        .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, _
                                    TSale.Text, Users_SolM, Users_Money, True)
                        Sum_Qty(Index, Col, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 12 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                    .Item(Col, Row).Value = TextValue
                    ' Column 8 becomes the product of the numbers before and after the first "*",
                    ' as in grid 1.
                    .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Else
                    ' Any other case stores the raw text.
                    .Item(Col, Row).Value = TextValue
                End If
            End With
        End If
        ' Leaves before the handler, so a run without errors never clears DS here or shows a
        ' message.
        Exit Sub
Check_Wafa_Error:
        ' Any rows from the failed lookup are removed, so the next lookup that shares DS does not
        ' see them.
        DS.Clear()
        ' The error text is shown in an exclamation box. Cells written before the error keep their
        ' values, and nothing is undone or retried.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub
End Class
