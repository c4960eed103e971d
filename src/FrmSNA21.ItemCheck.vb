' Turns the text typed into one cell of DG1 into a full item row by looking it up in the stock
' tables and filling the other cells of that row. Check_Wafa chooses a lookup by column index:
' warehouse name, group, item code, item name, serial or colour code, Stock_G serial, or type. Any
' other column, and any empty text, just stores the text. Each lookup reads into the shared DS,
' takes row 0 and clears DS afterwards. A filled item row then gets column 12 from Get_UPrice,
' column 17 from Read_Balance and column 18 from Read_KG, and Sum_Qty runs on it. Users_Check(11)
' switches between two column layouts that put measure, colour, quantity and type in different
' cells.
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TextValue is the raw text the user entered at cell (Col, Row) of DG1. The cell gets that
    ''' text, or values derived from it, only through the branches below. In several branches a
    ''' failed lookup leaves the cell as it was.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' A failing statement stops the lookup and its error is shown, rather than the next
        ' statement running on a partly filled row.
        On Error GoTo Check_Wafa_Error
        ' Doubling each single quote keeps the typed text inside the quoted SQL literals built
        ' below. For example, a'b becomes a''b. TextValue itself stays unchanged for the cell and
        ' for the comparisons.
        Dim SqlText As String = Replace(TextValue, "'", "''")
        With DG1
            ' The warehouse column is accepted only if Stock_V has a row with exactly that name.
            ' On a miss the cell is not written. On a hit the balance in column 17 is recomputed
            ' for the new warehouse.
            If Col = 0 And TextValue <> "" Then
                Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' The two Read_Balance calls match the two layouts. With Users_Check(11),
                    ' measure and colour are in columns 6 and 7 and the type is in column 9.
                    ' Without it, measure and colour are in columns 5 and 6 and an empty type is
                    ' passed.
                    If Users_Check(11) Then
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                    Else
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay)
                    End If
                End If
                ' DS is cleared after every lookup, so the tables hold no rows from this lookup
                ' when the next lookup begins.
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' When no item code is in the row yet, the group text is kept only if Stock_W has
                ' a group with exactly that name.
                Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then
                    .Item(1, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                ' Once the row has an item code, the group always comes from that item's SGroup in
                ' Stock_A. The typed group text is ignored.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                End If
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' The code search is a substring match, since the text is wrapped in % on both
                ' sides. For example, typing 12 matches both A123 and 120. SSP(1) is appended
                ' after the Where clause unchanged.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlText & "%'" & SSP(1), "Stock_A", DS)
                ' The row is filled only when exactly one item matches. Zero matches or several
                ' matches go to the Activation_FrmAL6 branch below.
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' A row without a warehouse takes Users_Stock, so Read_Balance below always
                    ' gets a warehouse value.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then      'TYPE Need
                        ' VB converts the DefType text to Boolean here. "True" selects Type1 and
                        ' Serial1, and "False" selects Type2 and Serial2. Text that converts to
                        ' neither raises an error, which goes to Check_Wafa_Error.
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        ' A quantity that Val reads as 0, including a blank cell, is set to 1. Any
                        ' quantity the user already entered is kept.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        ' A non-zero Users_ACC_T_VAT replaces the item's own VAT on every row. The
                        ' item's VAT is used only when Users_ACC_T_VAT is 0.
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        '====================================================================== PRICE Need
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        '====================================================================== BALANCE Need
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                    Else
                        ' In this layout column 9 holds the computed quantity rather than a type.
                        ' That is why Get_UPrice below is given the record's Type1 directly, and
                        ' Read_Balance is given an empty type.
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        ' Column 9 is column 7 times column 8 (NumType), rounded to Users_Digits
                        ' places. For example, 2.5 × 4 with Users_Digits = 2 gives 10, and a blank
                        ' column 7 first becomes 1, so NumType 12 gives 12.
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        '====================================================================== PRICE Need
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        '====================================================================== BALANCE Need
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay)
                    End If
                    ' Column 16 gets the item's NameE in both layouts, after the layout-specific
                    ' cells are set.
                    .Item(16, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString

                    ' Read_KG is passed DS and row index 0, so it runs before DS.Clear while the
                    ' matched Stock_A row is still loaded. It also gets column 9, which is the
                    ' type in one layout and the computed quantity in the other.
                    .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    ' Sum_Qty runs only after the row is fully filled, so it sees the new
                    ' quantity, price and balance cells.
                    Sum_Qty(Col, Row)
                Else
                    ' DS is cleared before Activation_FrmAL6 opens. The typed code is passed as
                    ' its first argument, the name slot is left empty, and the row's group and
                    ' index are passed as well.
                    DS.Clear()
                    Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' The name search matches the text anywhere in either NameA or NameE. As with
                ' codes, exactly one match fills the row.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlText & "%' Or [NameE] like '%" & SqlText & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then         'TYPE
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
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        '====================================================================== PRICE Need
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        '====================================================================== BALANCE Need
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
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
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        '====================================================================== PRICE Need
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        '====================================================================== BALANCE Need
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay)
                    End If
                    .Item(16, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' An unresolved name goes to Activation_FrmAL6 in its second argument, so the
                    ' first argument stays empty, unlike the code branch.
                    Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Type1 stays True unless the colour fallback below finds a Stock_C row whose Type
                ' is "1". It matters only when the text matches neither serial of the found item.
                Dim Type1 As Boolean = True
                ' Serials are matched exactly, not with LIKE, against both serial fields of
                ' Stock_A.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlText & "' Or [Serial2] = '" & SqlText & "')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    ' When no serial matches, the text is tried as an exact Stock_C colour code.
                    ' Its Code then loads the item into Stock_A.
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlText & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        ' Only the Type value "1" switches the fallback to Type2. Any other value
                        ' keeps Type1.
                        If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then
                            Type1 = False
                        End If
                    End If
                End If
                ' This branch takes the first matching row whenever at least one row exists,
                ' unlike the exactly-one rule for codes and names. If neither serial nor colour
                ' matched, Stock_A is empty here.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then   'TYPE
                        ' A text equal to Serial1 selects Type1, and one equal to Serial2 selects
                        ' Type2. A colour-code hit matches neither, so the Type1 flag from the
                        ' fallback decides.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            ' For a colour-code hit the typed text itself is stored as column 4,
                            ' not one of the item's serials.
                            .Item(4, Row).Value = TextValue
                            If Type1 Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            End If
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        '====================================================================== PRICE Need
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        '====================================================================== BALANCE Need
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                    Else
                        ' In this layout no type is stored, so only column 4 is chosen from the
                        ' serial match or the typed text.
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
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        '====================================================================== PRICE Need
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        '====================================================================== BALANCE Need
                        .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay)
                    End If
                    .Item(16, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' An unmatched serial or colour code opens Activation_FrmAL6 with both text
                    ' arguments empty, so only the group and row are passed on.
                    Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 5 And TextValue <> "" And .Item(2, Row).Value = "" And Users_Check(11) Then
                ' Stock_G is searched only in the type layout and only while the row has no code.
                ' The search is a substring match on Serial, and exactly one match is required.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & SqlText & "%'", "Stock_G", DS)
                If DS.Tables("Stock_G").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_G").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Name").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_G").Rows(0).Item("BarCode").ToString
                    .Item(6, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Color").ToString
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(9, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Type").ToString
                    .Item(15, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Note").ToString
                    ' Name, barcode, measure, colour, type and note come from the Stock_G row.
                    ' Stock_A is read by the resulting code only for NH, VAT, NameE and Read_KG.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    ' If the item code is missing from Stock_A, columns 10, 11, 16 and 18 keep
                    ' their old values, but price, balance and Sum_Qty still run.
                    If DS.Tables("Stock_A").Rows.Count > 0 Then     'VAT NH And Name ENG & KG
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        .Item(16, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    '====================================================================== PRICE Need
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    '====================================================================== BALANCE Need
                    .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                    ' This branch has no Else. With zero or several Stock_G matches nothing is
                    ' written and no dialog opens.
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) Then     'Type
                ' A type edit is checked against the item already in the row, so it needs both the
                ' type layout and an existing code.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' Only one of the item's two types is accepted. Any other text is replaced by
                    ' the item's default type, chosen by DefType as elsewhere.
                    If (TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString) Or (TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString) Then
                        .Item(9, Row).Value = TextValue
                    Else
                        ' The same DefType rule as in the code and name branches picks the default
                        ' type.
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                    End If
                    '====================================================================== PRICE Need
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    '====================================================================== BALANCE Need
                    .Item(17, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay)
                    '====================================================================== KG
                    .Item(18, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            Else
                ' Every column without a lookup, and every lookup column whose guard fails (empty
                ' text, or a code present or absent), just stores the typed text unchanged.
                .Item(Col, Row).Value = TextValue
            End If
        End With 'DG1
        ' Exit Sub keeps a normal run from falling into the error handler below.
        Exit Sub
Check_Wafa_Error:
        ' DS is cleared on failure too, so rows left by an interrupted lookup do not carry into
        ' the next call. The error's description is then shown.
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub
End Class
