' Fills one row of the DG1 grid from the stock tables after text is typed into one of its cells.
' Check_Wafa picks a query by column, reads the result into DS through Read_To_DataSet, and copies
' the matched item's group, code, names, serial, measure, colour, type, VAT, price and balance
' into the row. Users_Check(11) chooses between two cell layouts: with it set, column 9 holds the
' item type; without it, columns shift left by one and column 9 holds a computed quantity. DS is
' cleared after each lookup, Sum_Qty runs once a row is filled, and unmatched code or name
' searches are handed to Activation_FrmAL6.
Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Every branch needs non-empty text, and several also need the code cell (column 2) to be
    ''' empty or filled. Any combination not matched, including empty text in any column, falls to
    ''' the final Else and writes the text into the cell unchanged.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' A failing statement stops the lookup and its error is shown, rather than the next
        ' statement running on a partly filled row.
        On Error GoTo Check_Wafa_Error
        ' Check stays False except in the column 4 branch, where it records whether the match came
        ' through Stock_C with a Type of "1".
        Dim Check As Boolean
        ' Doubling each apostrophe keeps a name such as O'Neil inside the quoted SQL literal.
        ' Every query below that uses the typed text uses this copy.
        Dim SafeText As String = Replace(TextValue, "'", "''")
        ' VB's And evaluates both sides. An empty grid cell (Nothing) compares equal to "" in the
        ' later column 2 tests, so an untouched code cell counts as empty.
        If Col = 0 And TextValue <> "" Then
            Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SafeText & "'", "Stock_V", DS)
            ' An unknown stock name leaves the cell untouched rather than keeping the typed text.
            If DS.Tables("Stock_V").Rows.Count > 0 Then
                DG1.Item(0, Row).Value = TextValue
                ' The two Read_Balance calls pass the cells that hold measure, colour and type in
                ' each layout. The layout without Users_Check(11) has no type cell, so it passes
                ' "".
                If Users_Check(11) Then
                    DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay)
                Else
                    DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay)
                End If
            End If
            DS.Clear()
        ElseIf Col = 1 And TextValue <> "" And DG1.Item(2, Row).Value = "" Then
            Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SafeText & "'", "Stock_W", DS)
            If DS.Tables("Stock_W").Rows.Count > 0 Then
                DG1.Item(1, Row).Value = TextValue
            End If
            DS.Clear()
        ElseIf Col = 1 And TextValue <> "" And DG1.Item(2, Row).Value <> "" Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(DG1.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
            End If
            DS.Clear()
        ElseIf Col = 2 And TextValue <> "" Then
            ' This is a substring match, so "12" also matches codes such as "A123". SSP(1) is
            ' appended to the WHERE clause as is.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SafeText & "%'" & SSP(1), "Stock_A", DS)
            ' Only a single match fills the row. Zero or several matches go to Activation_FrmAL6
            ' in the Else branch.
            If DS.Tables("Stock_A").Rows.Count = 1 Then
                ' The stock cell is filled with Users_Stock only when it is empty, so a stock
                ' chosen earlier on the row is kept.
                If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                If Users_Check(11) Then
                    ' The DefType text is converted to Boolean. A true value picks Type1 and
                    ' Serial1, and a false value picks Type2 and Serial2.
                    If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                    Else
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                    End If
                    DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                    DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                    ' Val returns 0 for an empty or non-numeric quantity, which becomes 1. A
                    ' quantity the user already entered is kept.
                    If Val(DG1.Item(8, Row).Value) = 0 Then DG1.Item(8, Row).Value = 1
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                    ' A non-zero Users_ACC_T_VAT overrides the item's own VAT for every row.
                    If Users_ACC_T_VAT <> 0 Then
                        DG1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    End If
                    ' The price uses the type just chosen into column 9. Read_Balance then runs
                    ' with that type and the stock in column 0.
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay)
                Else
                    If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                    Else
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                    End If
                    DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                    DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                    If Val(DG1.Item(7, Row).Value) = 0 Then DG1.Item(7, Row).Value = 1
                    DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                    ' In this layout column 9 is quantity times NumType, rounded to Users_Digits
                    ' places. For example, quantity 3 and NumType 12 give 36.
                    DG1.Item(9, Row).Value = Math.Round(Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value), Users_Digits)
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        DG1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    End If
                    ' This layout has no type cell, so the price is always looked up with Type1,
                    ' whatever DefType says.
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay)
                End If
                DG1.Item(16, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                ' Read_KG receives DS with row index 0 and column 9. In the two layouts column 9
                ' holds the type or the computed quantity respectively.
                DG1.Item(18, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                ' Sum_Qty runs only after every cell of the row is filled, so it sees the final
                ' values.
                Sum_Qty(Col, Row)
            Else
                ' DS is cleared before the hand-off, so no rows from this failed search remain in
                ' DS while Activation_FrmAL6 runs.
                DS.Clear()
                ' The typed text goes in the first argument as a code search. The column 3 branch
                ' passes it second as a name, and the column 4 branch passes neither.
                Activation_FrmAL6(TextValue, "", DG1.Item(1, Row).Value, Row)
            End If
            DS.Clear()
        ElseIf Col = 3 And TextValue <> "" And DG1.Item(2, Row).Value = "" Then
            ' This branch matches the text anywhere in either name column and otherwise follows
            ' the code branch above. It only runs while the code cell is empty, so retyping a name
            ' on a filled row just overwrites the cell.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SafeText & "%' Or [NameE] like '%" & SafeText & "%')" & SSP(1), "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count = 1 Then
                If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                If Users_Check(11) Then
                    If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                    Else
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                    End If
                    DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                    DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                    If Val(DG1.Item(8, Row).Value) = 0 Then DG1.Item(8, Row).Value = 1
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        DG1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    End If
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay)
                Else
                    If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                    Else
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                    End If
                    DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                    DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                    If Val(DG1.Item(7, Row).Value) = 0 Then DG1.Item(7, Row).Value = 1
                    DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                    DG1.Item(9, Row).Value = Math.Round(Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value), Users_Digits)
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        DG1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    End If
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay)
                End If
                DG1.Item(16, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                DG1.Item(18, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                Sum_Qty(Col, Row)
            Else
                DS.Clear()
                Activation_FrmAL6("", TextValue, DG1.Item(1, Row).Value, Row)
            End If
            DS.Clear()
        ElseIf Col = 4 And TextValue <> "" And DG1.Item(2, Row).Value = "" Then
            Check = True
            ' The serial search is exact, unlike the code and name searches. Either serial of an
            ' item can match.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SafeText & "' Or [Serial2] = '" & SafeText & "')" & SSP(1), "Stock_A", DS)
            ' With no serial match, the text is tried as a Stock_C colour. The item is then
            ' reloaded by the Stock_C row's Code into the same Stock_A table.
            If DS.Tables("Stock_A").Rows.Count = 0 Then
                Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SafeText & "'", "Stock_C", DS)
                If DS.Tables("Stock_C").Rows.Count > 0 Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                    ' A Stock_C Type of "1" later selects Type2 instead of Type1 when the text
                    ' matches neither serial.
                    If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then Check = False
                End If
            End If
            ' This test covers both routes. If Stock_C had no row either, Stock_A is still empty
            ' and the row goes to Activation_FrmAL6 with both search texts empty.
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                If Users_Check(11) Then
                    ' The serial that matched decides the type. For example, typing the item's
                    ' Serial2 sets Type2.
                    If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                    ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                    Else
                        ' Reached when the item was found through Stock_C: the typed text is kept
                        ' as the serial, and Check picks the type.
                        DG1.Item(4, Row).Value = TextValue
                        If Check Then
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        Else
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If
                    End If
                    DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                    DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                    If Val(DG1.Item(8, Row).Value) = 0 Then DG1.Item(8, Row).Value = 1
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        DG1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    End If
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay)
                Else
                    If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                    ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                        DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                    Else
                        ' Without Users_Check(11) there is no type cell, so a Stock_C match only
                        ' keeps the typed text as the serial.
                        DG1.Item(4, Row).Value = TextValue
                    End If
                    DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                    DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                    If Val(DG1.Item(7, Row).Value) = 0 Then DG1.Item(7, Row).Value = 1
                    DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                    DG1.Item(9, Row).Value = Math.Round(Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value), Users_Digits)
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        DG1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    End If
                    ' As in the other branches without a type cell, the price always uses Type1.
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay)
                End If
                DG1.Item(16, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                DG1.Item(18, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                Sum_Qty(Col, Row)
            Else
                DS.Clear()
                Activation_FrmAL6("", "", DG1.Item(1, Row).Value, Row)
            End If
            DS.Clear()
        ElseIf Col = 5 And TextValue <> "" And DG1.Item(2, Row).Value = "" And Users_Check(11) Then
            ' Stock_G supplies the row's group, code, name, barcode, measure, colour, type and
            ' note. Stock_A is read afterwards only for NH, VAT, NameE and the KG value.
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & SafeText & "%'", "Stock_G", DS)
            If DS.Tables("Stock_G").Rows.Count = 1 Then
                If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                DG1.Item(1, Row).Value = DS.Tables("Stock_G").Rows(0)("SGroup").ToString
                DG1.Item(2, Row).Value = DS.Tables("Stock_G").Rows(0)("Code").ToString
                DG1.Item(3, Row).Value = DS.Tables("Stock_G").Rows(0)("Name").ToString
                DG1.Item(4, Row).Value = DS.Tables("Stock_G").Rows(0)("BarCode").ToString
                DG1.Item(6, Row).Value = DS.Tables("Stock_G").Rows(0)("Mensure").ToString
                DG1.Item(7, Row).Value = DS.Tables("Stock_G").Rows(0)("Color").ToString
                If Val(DG1.Item(8, Row).Value) = 0 Then DG1.Item(8, Row).Value = 1
                DG1.Item(9, Row).Value = DS.Tables("Stock_G").Rows(0)("Type").ToString
                DG1.Item(15, Row).Value = DS.Tables("Stock_G").Rows(0)("Note").ToString
                ' DS is not cleared before this read, so the Stock_G table stays in DS alongside
                ' Stock_A until the DS.Clear after the branch.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(DG1.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        DG1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                    End If
                    DG1.Item(16, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    DG1.Item(18, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                End If
                ' Price and balance are computed from the Stock_G values even when Stock_A has no
                ' row for the code.
                DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay)
                Sum_Qty(Col, Row)
            End If
            DS.Clear()
        ElseIf Col = 9 And TextValue <> "" And DG1.Item(2, Row).Value <> "" And Users_Check(11) Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(DG1.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                    DG1.Item(9, Row).Value = TextValue
                Else
                    If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                    Else
                        DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                    End If
                End If
                ' A type change re-prices the row and recomputes balance and KG before Sum_Qty
                ' updates the totals.
                DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                DG1.Item(17, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay)
                DG1.Item(18, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                Sum_Qty(Col, Row)
            End If
            DS.Clear()
        Else
            ' Columns with no lookup, and empty text in any column, are stored exactly as typed.
            DG1.Item(Col, Row).Value = TextValue
        End If
        ' Exit Sub keeps the normal path from falling into the error handler below.
        Exit Sub
Check_Wafa_Error:
        ' DS is cleared first so rows from a half-finished lookup are not left in DS before the
        ' message is shown.
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub
End Class
