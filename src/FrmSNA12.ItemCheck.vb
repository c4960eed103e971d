' Fills a line of the DG grid from the stock tables when text is entered into one of its cells,
' choosing the lookup by the column number passed in. Each lookup runs through Read_To_DataSet
' into the shared DS, copies fields of the first returned row into fixed column positions, and
' then clears DS so the next lookup starts empty. Users_Check(11) switches between two column
' layouts: when true, column 9 holds the type and column 8 the quantity; otherwise columns 5 to 9
' hold measure, colour, a count, NumType and their product. A code, name or serial search that
' does not settle on an item passes the text to Activation_FrmAL6 for the same row, while a
' successful fill ends with Sum_Qty. Entries that meet no branch condition are written into the
' cell as typed.
Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

    Private Sub Check_Wafa(TextValue As String, Col As Integer, Row As Integer)
        ' With this in force, a failing statement stops the filling of the line, the error is
        ' shown and the lookup rows are cleared.
        On Error GoTo Check_Wafa_Err
        ' Single quotes in the typed text are doubled so they stay inside the quoted SQL literals
        ' below; the unchanged TextValue, not SqlText, is what gets written into the grid.
        Dim SqlText As String = Replace(TextValue, "'", "''")
        With DG
            ' Stock column: the text is kept only if Stock_V has a row with exactly that name;
            ' with no match the cell is left as it was and nothing is reported.
            If Col = 0 And TextValue <> "" Then
                Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' Read_Balance gets the code, the stock and the measure and colour columns,
                    ' plus the type from column 9 in the Users_Check(11) layout; the other layout
                    ' has no type column, so an empty string is passed. Column 18 is written only
                    ' when Users_CheckL(16) is set.
                    If Users_Check(11) = True Then
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                    .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                    .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If

                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Group column while the line has no item code: the typed group is accepted only
                ' if Stock_W has that exact name.
                Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then .Item(1, Row).Value = TextValue
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                ' Once the line has a code, the group is taken from that item's SGroup in Stock_A
                ' and the typed text is dropped; if the code has no Stock_A row the cell keeps its
                ' old value.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                DS.Clear()

            ElseIf Col = 2 And TextValue <> "" Then
                ' Code column: a partial LIKE match on Code, with whatever condition SSP(1)
                ' appends. A typed 12 also matches 312 or 1200, so the line is filled only when
                ' exactly one row comes back.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlText & "%'" & SSP(1), "Stock_A", DS)

                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' A blank stock cell defaults to Users_Stock; a stock already chosen on the
                    ' line is kept.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The DefType text is converted to Boolean by the If: true picks Type1 and
                        ' Serial1, false picks Type2 and Serial2, and text that cannot be
                        ' converted raises an error handled at Check_Wafa_Err.
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' Quantity becomes 1 only when the cell is empty or zero, so re-selecting
                        ' an item on a line keeps the quantity already entered.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        ' A nonzero Users_ACC_T_VAT replaces the item's own VAT rate on every
                        ' line.
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        ' Get_UPrice runs after column 9 holds the chosen type, so the price
                        ' follows that type together with the header's SCode, TSale, SolM and
                        ' SMoney.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)

                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                    .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' This layout has no type cell: the serial still follows DefType, but the
                        ' price below is always asked for with Type1.
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        ' Column 9 is column 7 times column 8, rounded to Users_Digits: with 3 in
                        ' column 7 and NumType 12 it becomes 36. Because column 7 defaults to 1, a
                        ' fresh line gets exactly NumType.
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)

                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                   .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    ' Columns 19 and 20 are set in both layouts; Read_KG receives DS, 0 and column
                    ' 9, which is the type in one layout and the computed product in the other.
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    ' Sum_Qty is called only after every column is filled, so it works on the
                    ' completed line.
                    Sum_Qty(Col, Row)
                Else
                    ' Zero or several matches: DS is emptied first, then Activation_FrmAL6 gets
                    ' the typed code as its first argument, the line's group and the row index.
                    DS.Clear()
                    Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If

                ' Reached after both outcomes, so matched rows never stay in DS for the next
                ' lookup.
                DS.Clear()

            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Name column while the line has no code: the text is matched with LIKE against
                ' both NameA and NameE, so part of either name is enough. The fill repeats the
                ' code-column fill, and an unresolved search passes the text to Activation_FrmAL6
                ' as its second argument instead.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlText & "%' Or [NameE] like '%" & SqlText & "%')" & SSP(1), "Stock_A", DS)

                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)


                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                    .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)

                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                   .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()

            ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' MyBarcod turns False only when the item is reached through a Stock_C entry whose
                ' Type is 1; it matters only when the typed text equals neither of the item's
                ' serials.
                Dim MyBarcod As Boolean = True

                ' Barcode column while the line has no code: an exact match on either serial is
                ' tried first. Unlike the code and name searches, several hits are accepted and
                ' row 0 is used.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlText & "' Or [Serial2] = '" & SqlText & "')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    ' Fallback: the text is looked up as a Stock_C Color value, and on a hit the
                    ' item is read into the Stock_A table by that entry's Code.
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlText & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then MyBarcod = False
                    End If
                End If

                If DS.Tables("Stock_A").Rows.Count > 0 Then

                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock

                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The type follows whichever serial the text equals. For a Stock_C match
                        ' the typed text itself goes into column 4 and MyBarcod chooses the type,
                        ' so an entry with Type 1 puts Type2 into column 9.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If MyBarcod Then .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString Else .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If

                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)

                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                    .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' The same serial choice for the other layout; no type is stored and
                        ' pricing below uses Type1.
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
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)

                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                   .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' With no serial and no Stock_C match, Activation_FrmAL6 is called with both
                    ' search texts empty.
                    Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If

                DS.Clear()

            ElseIf Col = 5 And TextValue <> "" And .Item(2, Row).Value = "" And Users_Check(11) Then
                ' Serial column, only in the Users_Check(11) layout and while the line has no
                ' code: a partial match in Stock_G. Only a single hit fills the line; any other
                ' count writes nothing, not even the typed text.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & SqlText & "%'", "Stock_G", DS)
                If DS.Tables("Stock_G").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_G").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_G").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_G").Rows(0)("Name").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_G").Rows(0)("BarCode").ToString

                    .Item(6, Row).Value = DS.Tables("Stock_G").Rows(0)("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_G").Rows(0)("Color").ToString
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(9, Row).Value = DS.Tables("Stock_G").Rows(0)("Type").ToString
                    .Item(15, Row).Value = DS.Tables("Stock_G").Rows(0)("Note").ToString
                    ' Date1 and Date2 pass through CDate, so a blank or unparseable value raises
                    ' an error that stops the fill here through Check_Wafa_Err, leaving the
                    ' columns already set.
                    .Item(16, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0)("Date1").ToString), "yyyy/MM/dd")
                    .Item(17, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0)("Date2").ToString), "yyyy/MM/dd")

                    ' The Stock_G row has no NH, VAT or English name, so Stock_A is read by the
                    ' code just copied; without a Stock_A row those columns keep their previous
                    ' contents.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)

                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If

                    ' Price and balance use the type copied from Stock_G's Type column.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)

                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                    .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Sum_Qty(Col, Row)

                End If

                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) Then

                ' Type column when the line has a code: the typed type is kept only if it equals
                ' the item's Type1 or Type2; any other text is replaced by the type chosen by
                ' DefType.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)

                If DS.Tables("Stock_A").Rows.Count > 0 Then

                    If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If

                    End If

                    ' A type change reprices the line and refreshes column 18 and column 20; the
                    ' quantity columns are left alone.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)

                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value,
                                                                    .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)

                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)

                End If
                DS.Clear()

            ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And
                Users_Check(11) Then
                ' Note column entered as a product such as 2*3 while quantity in column 8 is still
                ' zero: the text is stored and quantity becomes 6. Val reads the leading number
                ' and stops at the star, and Remove drops everything up to the first star, so
                ' 2.5*4*2 gives 2.5 × 4 = 10.
                .Item(Col, Row).Value = TextValue
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
            Else
                ' Every other case is written as entered; empty text reaches here for any column
                ' and blanks the cell.
                .Item(Col, Row).Value = TextValue
            End If
        End With
        Exit Sub
Check_Wafa_Err:
        DS.Clear()
        MsgBox(Err.Description)
    End Sub
End Class
