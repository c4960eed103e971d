' Checks and completes one edited cell in one of three item grids, DG1 to DG3, by looking the
' typed text up in stock tables through Read_To_DataSet and the shared DataSet DS. The three grid
' blocks repeat the same branches, so a change to one must be copied to the other two. A single
' match on a code, name or serial fills the whole row (store, group, code, name, serial, the unit
' fields and a price from Get_UPrice) and then calls Sum_Qty. An unmatched or ambiguous search
' passes the row to Activation_FrmAL6 instead. Users_Check(11) selects one of two column layouts,
' which shift the later columns by one position.
Imports MySql.Data.MySqlClient
Imports System.Data.SQLite
Partial Public Class FrmSNA3
    Inherits Form

    ''' <summary>
    ''' Index picks the grid, Col and Row pick the cell, and TextValue is the text to check. The
    ''' method returns nothing. Its effects are the cells it writes, its calls to Sum_Qty,
    ''' Get_UPrice or Activation_FrmAL6, and DS, which every branch that reads into it leaves
    ''' without rows.
    ''' </summary>
    Private Sub Check_Wafa(ByVal Index As Integer, ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Any runtime error stops the check, empties DS and is shown to the user. This covers a
        ' failed lookup, a missing column and a failed conversion. Cells written before the error
        ' keep their values.
        On Error GoTo Check_Wafa_Error
        ' Passing True makes Controls.Find search nested containers, and the first control named
        ' DG plus Index is used. If there is none, indexing the empty array raises an error, and
        ' CType fails if the control is not a DataGridView. This lookup runs before Index is
        ' tested, so any Index still needs a grid with that name or the call ends in the message
        ' box.
        With CType(Me.Controls.Find("DG" & Index, True)(0), DataGridView)
            ' Grids 2 and 3 below repeat this block exactly, so the comments here also explain
            ' those blocks.
            If Index = 1 Then
                ' Column 0 accepts only a name found in Stock_V. For an unknown name this method
                ' writes nothing to the cell.
                If Col = 0 And TextValue <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_V", DS)
                    ' Only the row count matters here: any number of matching rows above zero
                    ' accepts the text.
                    If DS.Tables("Stock_V").Rows.Count > 0 Then .Item(0, Row).Value = TextValue
                    ' DataSet.Clear removes the rows but keeps each table and its columns, so
                    ' DS.Tables("Stock_V") still exists, empty, on the next call.
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count > 0 Then .Item(1, Row).Value = TextValue
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And Not (.Item(2, Row).Value = "") Then
                    ' This lookup uses the code already in column 2 and appends no SSP(1) text,
                    ' unlike the code, name and serial searches.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value, "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    DS.Clear()
                ElseIf Col = 2 And TextValue <> "" Then
                    ' The code is matched anywhere inside Code, so typing 12 finds both A12 and
                    ' 120. Single quotes are doubled to keep the literal closed, but % and _ in
                    ' the text still act as LIKE wildcards. SSP(1) is appended after the
                    ' condition, so whatever it returns must continue the WHERE clause as valid
                    ' SQL.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                    ' Exactly one match is required. If 12 matches both A12 and 120 the count is
                    ' 2, and the row goes to Activation_FrmAL6 instead of taking either item.
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        ' A store already chosen in column 0 is kept. Only an empty column 0 takes
                        ' Users_Stock.
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                        ' Column 2 is overwritten with the full stored code, so partial text such
                        ' as 12 becomes A12.
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                        ' When Users_Check(11) is True, column 9 holds the type and column 8 is
                        ' the column defaulted to 1. When it is False, the type has no column:
                        ' column 7 is defaulted to 1, column 8 takes NumType, and column 9 holds
                        ' the product of columns 7 and 8.
                        If Users_Check(11) = True Then
                            ' DefType's text is converted to Boolean for this comparison. True or
                            ' False text converts, and so does a number such as 1 or 0. An empty
                            ' value, as from a null field, fails the conversion and ends the check
                            ' through the handler. A true result selects Type1 and Serial1,
                            ' anything else Type2 and Serial2.
                            If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                            ' Val reads only a leading number, so a blank cell, 0, or text such as
                            ' abc reads as 0 and becomes 1. A cell already holding 3 is left as it
                            ' is.
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            ' The price is looked up for the code and for the type just placed in
                            ' column 9, with TSale.Text and the user values passed through. In
                            ' this method the second argument is always an empty string and the
                            ' last is always True.
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                            Else
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                            End If
                            .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                            ' In this layout column 7 takes the default of 1, and column 8 then
                            ' receives NumType from the item.
                            If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                            .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                            ' Column 9 is the product of columns 7 and 8, rounded to Users_Digits
                            ' places: 2.5 and 4 give 10. Math.Round sends a midpoint to the even
                            ' digit, so with Users_Digits 0 a product of 2.5 gives 2 and 3.5 gives
                            ' 4. Users_Digits outside 0 to 15 raises an error.
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            ' Here the price always uses Type1, whatever DefType says, because
                            ' this layout keeps no type column.
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        ' Sum_Qty runs only after every cell of the row has been written. The fill
                        ' paths and the column 9 path call it; the column 12 path and plain writes
                        ' do not.
                        Sum_Qty(Index, Col, Row)
                    Else
                        ' On no match or several matches, DS is emptied before Activation_FrmAL6
                        ' is called and again after it returns. The typed code goes in the first
                        ' text argument, the second is empty, and the row's current group is
                        ' passed as well.
                        DS.Clear()
                        Activation_FrmAL6(Index, TextValue, "", .Item(1, Row).Value, Row)
                    End If
                    ' On the one-match path this is the only clear. On the other path it repeats
                    ' the clear made before Activation_FrmAL6.
                    DS.Clear()
                ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' The text may appear anywhere in either NameA or NameE. The OR is wrapped in
                    ' parentheses, so any condition SSP(1) appends joins the whole OR and not just
                    ' its second half.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                        ' Column 3 always shows NameA, even when the text matched only NameE.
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        ' Here the name search passes the typed text in the second text argument
                        ' and leaves the first empty, the reverse of the code search.
                        Activation_FrmAL6(Index, "", TextValue, .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' i records which type applies when the item is reached through Stock_C. It
                    ' starts True, which selects Type1, and becomes False only when the Stock_C
                    ' row's Type is 1.
                    Dim i As Boolean = True
                    ' Serial1 or Serial2 must equal the text exactly, unlike the partial code and
                    ' name searches.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & _
                    "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                    ' Stock_C is searched on its Color column only when no serial matches, and its
                    ' Code is then used to reload Stock_A. Because the first Stock_A read returned
                    ' no rows, the table holds only this second query's rows, whether
                    ' Read_To_DataSet appends or replaces.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                        If DS.Tables("Stock_C").Rows.Count > 0 Then
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                            ' The Type is compared as text, so only exactly 1 sets i to False. Any
                            ' other Type, including an empty one, keeps Type1.
                            If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then i = False
                        End If
                    End If
                    ' Several matching rows are accepted here, unlike the code and name searches,
                    ' and row 0 is used.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                        If Users_Check(11) = True Then
                            ' TextValue is compared with each serial again to learn which one
                            ' matched. The final Else covers an item reached through Stock_C:
                            ' column 4 keeps the typed text and i picks the type.
                            If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                            ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                            Else
                                .Item(4, Row).Value = TextValue
                                If i = True Then
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                Else
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                End If
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Else
                            ' This is the same serial choice for the layout without a type column.
                            ' i is not used here, and the price below always uses Type1.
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        ' Both search texts are empty here, so the typed serial is not passed on.
                        Activation_FrmAL6(Index, "", "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value, "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' A typed type is kept only if it equals the item's Type1 or Type2.
                        ' Anything else is replaced by the DefType default: with Type1 A, Type2 B
                        ' and DefType True, typing C gives A.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                            .Item(9, Row).Value = TextValue
                        Else
                            If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            End If
                        End If
                        ' The price is recomputed for the type now in column 9 before Sum_Qty
                        ' runs. If the code is missing from Stock_A, nothing changes, not even
                        ' column 9.
                        .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Sum_Qty(Index, Col, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 12 And TextValue <> "" And Not TextValue.IndexOf("*") = -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                    .Item(Col, Row).Value = TextValue
                    ' Val stops at the *, so the left factor is the number before it, and Remove
                    ' drops everything up to and including the first *. For 2.5*4 this gives 2.5
                    ' times 4 = 10. An empty side reads as 0, so 3* or *5 gives 0, and 2*3*4 gives
                    ' 2 times Val of 3*4, which is 3, so 6.
                    .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Else
                    ' Every other case lands here: a column with no rule, a rule whose conditions
                    ' fail, and every empty TextValue, since all the lookups require text.
                    ' Blanking a cell therefore clears only that cell, and fields filled earlier
                    ' by a lookup remain.
                    .Item(Col, Row).Value = TextValue
                End If
            ElseIf Index = 2 Then
                If Col = 0 And TextValue <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_V", DS)
                    If DS.Tables("Stock_V").Rows.Count > 0 Then .Item(0, Row).Value = TextValue
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count > 0 Then .Item(1, Row).Value = TextValue
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And Not (.Item(2, Row).Value = "") Then
                    ' For example, if the row's code has SGroup X and the user types Y in column
                    ' 1, column 1 ends as X.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value, "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    DS.Clear()
                ElseIf Col = 2 And TextValue <> "" Then
                    ' Only Code is searched in this branch. An item whose name contains the text
                    ' but whose code does not is not found here.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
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
                            ' This default is set after the type and serial but does not affect
                            ' the price, because Get_UPrice is not given column 8.
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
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
                            ' NumType arrives as text and Val reads it. An empty or non-numeric
                            ' NumType makes column 9 zero, while 12 with column 7 at 3 gives 36.
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        ' The group passed is the current column 1 value, which may still be empty
                        ' on a new row.
                        Activation_FrmAL6(Index, TextValue, "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, "", TextValue, .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' i is declared inside this branch, so it starts as True on every call.
                    Dim i As Boolean = True
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & _
                    "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                        If DS.Tables("Stock_C").Rows.Count > 0 Then
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                            If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then i = False
                        End If
                    End If
                    ' If neither the serial nor Stock_C finds the item, or Stock_C names a code
                    ' that is missing from Stock_A or excluded by the SSP(1) text, the count is 0
                    ' and the row goes to Activation_FrmAL6.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                        If Users_Check(11) = True Then
                            If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                            ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                            Else
                                .Item(4, Row).Value = TextValue
                                If i = True Then
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                Else
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                End If
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, "", "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                    ' The exact code lookup here adds no SSP(1) text, so the item is found even if
                    ' the filtered searches would skip it.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value, "'", "''") & "'", "Stock_A", DS)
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
                        .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Sum_Qty(Index, Col, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 12 And TextValue <> "" And Not TextValue.IndexOf("*") = -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                    .Item(Col, Row).Value = TextValue
                    .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Else
                    .Item(Col, Row).Value = TextValue
                End If
            ElseIf Index = 3 Then
                If Col = 0 And TextValue <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_V", DS)
                    If DS.Tables("Stock_V").Rows.Count > 0 Then .Item(0, Row).Value = TextValue
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count > 0 Then .Item(1, Row).Value = TextValue
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And Not (.Item(2, Row).Value = "") Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value, "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    DS.Clear()
                ElseIf Col = 2 And TextValue <> "" Then
                    ' An exact code can still be ambiguous: typing A1 when both A1 and A10 exist
                    ' returns two rows, so no fill happens.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, TextValue, "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                    ' A text that matches one item by NameA and another by NameE gives two rows
                    ' and no fill.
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, "", TextValue, .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Dim i As Boolean = True
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & _
                    "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                        If DS.Tables("Stock_C").Rows.Count > 0 Then
                            ' When several Stock_C rows carry the same Color text, only row 0 is
                            ' used, for both the Code and the Type.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                            If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then i = False
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                        If Users_Check(11) = True Then
                            If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                            ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                            Else
                                .Item(4, Row).Value = TextValue
                                If i = True Then
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                                Else
                                    .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                                End If
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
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
                            .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Users_SolM, Users_Money, True)
                        End If
                        Sum_Qty(Index, Col, Row)
                    Else
                        DS.Clear()
                        Activation_FrmAL6(Index, "", "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value, "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' Both tests are evaluated because Or does not short-circuit, which is
                        ' harmless here since each only reads row 0.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                            .Item(9, Row).Value = TextValue
                        Else
                            If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            End If
                        End If
                        .Item(10, Row).Value = Get_UPrice(.Item(2, Row).Value, "", .Item(9, Row).Value, TSale.Text, Users_SolM, Users_Money, True)
                        Sum_Qty(Index, Col, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 12 And TextValue <> "" And Not TextValue.IndexOf("*") = -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                    .Item(Col, Row).Value = TextValue
                    ' Column 12 keeps the full typed text, such as 2.5*4, while column 8 holds
                    ' only the rounded product.
                    .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Else
                    .Item(Col, Row).Value = TextValue
                End If
            End If
        End With
        ' Exit Sub keeps the normal path from running into the handler below.
        Exit Sub
Check_Wafa_Error:
        DS.Clear()
        ' Only Err.Description is shown, and the error goes no further, so the caller carries on
        ' as if the check had finished.
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)

    End Sub

End Class
