' Checks a value typed into a cell of the DG grid and, for columns that identify an item, looks
' the item up and fills the rest of the row. Check_Wafa picks a branch by column. Column 0 is
' checked against Stock_V names and column 1 against Stock_W names. Code, name, serial and Stock_G
' serial entries query Stock_A (and Stock_C or Stock_G) and copy group, code, names, serial,
' Mensure, Color, type, VAT, price, balance and weight into fixed column positions. Which
' positions hold Mensure, Color, the count and the type depends on Users_Check(11), so each branch
' fills the two layouts separately. All lookups share the DS dataset, which each branch clears
' after use. A filled row ends with Sum_Qty, and a code or name search that does not find exactly
' one item hands over to Activation_FrmAL6.
Partial Public Class FrmSNA11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Results are written straight into row Row of DG. With Users_Check(11) true, cols 6 and 7 get
    ''' Mensure and Color, col 8 a count defaulting to 1, and col 9 the type. Otherwise cols 5 and 6
    ''' get Mensure and Color, col 7 the count, col 8 NumType and col 9 their product. Empty
    ''' TextValue reaches the final Else and is stored as is.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Any runtime error is skipped and execution continues with the next statement. Examples
        ' are a column missing from a result row or a date CDate cannot parse. A row can therefore
        ' end up only partly filled.
        On Error Resume Next
        With DG
            ' Column 0 takes only a Name found in Stock_V; for an unknown name this branch writes
            ' nothing to the cell.
            If Col = 0 And TextValue <> "" Then
                ' Quotes in TextValue are doubled before concatenation, so a name containing an
                ' apostrophe stays inside the SQL string literal.
                Call Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_V", DS)
                If DS.Tables.Contains("Stock_V") AndAlso DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' The col 18 balance is refreshed only when Users_CheckL(16) is set. In the
                    ' Users_Check(11) layout it passes code, col 0, Mensure, Color and type. The
                    ' other layout passes an empty type, because its col 9 holds a product.
                    If Users_Check(11) = True Then
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
                ' DS.Clear empties the rows of every table in the shared dataset, so this lookup's
                ' rows are not left behind for the next call's Rows.Count tests.
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' While col 2 holds no code, column 1 accepts only a Name present in Stock_W.
                Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                If DS.Tables.Contains("Stock_W") AndAlso DS.Tables("Stock_W").Rows.Count > 0 Then
                    .Item(1, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                ' Once col 2 holds a code, the typed text is ignored. Col 1 is overwritten with
                ' that item's SGroup, keeping the group tied to the chosen item.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                End If
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' Code is matched partially, with SSP(1) appended to the query, and the row is
                ' filled only on exactly one match. For example, typing 12 when codes 120 and 312
                ' both exist returns two rows and goes to Activation_FrmAL6 instead.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' An empty col 0 receives Users_Stock; a value already there is kept.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' VB converts the DefType text to Boolean: true selects Type1 and Serial1,
                        ' false selects Type2 and Serial2.
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' Val gives 0 for empty or non-numeric text, so such a count becomes 1,
                        ' while a nonzero count already entered is kept.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        ' A nonzero Users_ACC_T_VAT replaces the item's own VAT for every item.
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        ' The price uses the type just placed in col 9, together with SCode,
                        ' TSale, SolM and SMoney from the form. The col 9 branch below reprices
                        ' when the type changes.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Else .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' Same defaulting as col 8 in the other layout: a count of 0, empty or
                        ' text becomes 1.
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        ' Col 9 is col 7 times NumType, rounded to Users_Digits. For example, 3 ×
                        ' 12 gives 36, and 2.5 × 1.333 at 2 digits gives 3.3325, rounded to 3.33.
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        ' In this layout col 9 holds the product, so the price always uses Type1,
                        ' whatever DefType says.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    ' Read_KG receives DS with the Stock_A result at row 0 and col 9. Col 9 is the
                    ' type in one layout and the product in the other.
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    ' Totals are recalculated only after a row has been filled from a unique
                    ' match.
                    Call Sum_Qty(Col, Row)
                Else
                    ' For zero or several matches, DS is emptied first. Activation_FrmAL6 then
                    ' receives the search text as its first argument, plus the current group and
                    ' the row.
                    DS.Clear()
                    Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Same filling as the code branch, but the text is matched partially against NameA
                ' or NameE, and only while col 2 has no code. A non-unique result passes the text
                ' as the second argument of Activation_FrmAL6.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 1 Then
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
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Else .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                'Barcode
                Dim _Def As Boolean = True
                ' Barcode lookup first tries an exact match on Serial1 or Serial2.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                ' The text is tried as a Color in Stock_C only if Stock_A returned nothing. A hit
                ' re-queries Stock_A by that row's Code, and a Stock_C Type of "1" sets _Def False
                ' so Type2 is chosen later.
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 0 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                    If DS.Tables.Contains("Stock_C") AndAlso DS.Tables("Stock_C").Rows.Count > 0 Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then
                            _Def = False
                        End If
                    End If
                End If
                ' Unlike the code and name branches, this tests > 0, so the first item is used
                ' when several share a serial. No match calls Activation_FrmAL6 with both search
                ' texts empty.
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The matching serial decides the type: text equal to Serial2 gives Type2.
                        ' When the item came through Stock_C, neither serial matches, so col 4
                        ' keeps the scanned text and _Def picks the type.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If _Def = True Then .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString Else .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' In this layout _Def is not consulted; only col 4 depends on which serial
                        ' matched, and the price still uses Type1.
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
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 5 And TextValue <> "" And .Item(2, Row).Value = "" And Users_Check(11) = True Then
                'Barcode
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & Replace(TextValue, "'", "''") & "%'", "Stock_G", DS)
                ' Col 5 applies only in the Users_Check(11) layout with no code yet. A partial
                ' Serial match in Stock_G must be unique, otherwise nothing is written and the
                ' typed text is not kept.
                If DS.Tables.Contains("Stock_G") AndAlso DS.Tables("Stock_G").Rows.Count = 1 Then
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
                    ' Date1 and Date2 are read as text, parsed with CDate and reformatted as
                    ' yyyy/MM/dd. A value that cannot be parsed leaves the cell unchanged under On
                    ' Error Resume Next.
                    .Item(16, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0)("Date1").ToString), "yyyy/MM/dd")
                    .Item(17, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0)("Date2").ToString), "yyyy/MM/dd")
                    ' Stock_A is read by the code taken from Stock_G to fill NH, VAT, NameE and
                    ' weight. The price and balance after End If are computed even when this
                    ' lookup finds nothing.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Call Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                ' Editing col 9 is handled only in the Users_Check(11) layout and only once a code
                ' is present.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' The typed type is accepted only if it equals Type1 or Type2. For example,
                    ' with Type1 "A" and Type2 "B", typing "C" reverts col 9 to the DefType
                    ' default.
                    If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString Then .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString Else .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                    End If
                    ' Price, balance, weight and totals are all refreshed for the type now in col
                    ' 9.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                ' When col 15 holds text with "*" and the col 8 count is zero, col 8 becomes the
                ' product of the numbers on either side. Val stops at the first non-numeric
                ' character: for "2*3.5", Val reads 2 and the part after "*" reads 3.5, giving 7.
                ' With a nonzero count the text is simply stored.
                .Item(Col, Row).Value = TextValue
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
            Else
                ' Any other case stores the text unchanged. This covers unhandled columns, empty
                ' text, and branch conditions not met, such as col 5 or col 9 outside the
                ' Users_Check(11) layout.
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub
End Class
