' Checks and completes one edited cell of DG. The column being edited picks a lookup against a
' stock table. A match fills the rest of the row, and any other edit is written through as typed.
' An item found by code, name, serial, color or Stock_G serial fills its names, serial, unit,
' color, default quantity, discount, VAT, a Get_UPrice price, a Read_Balance balance and a Read_KG
' value, then Sum_Qty recomputes the line and the totals. Users_Check(11) switches between two
' column layouts, and DS serves as shared scratch storage that is cleared after each lookup.
Imports System.Data.OleDb

Partial Public Class FrmSNA15
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TextValue is the text typed into cell (Col, Row). Branches are tried in order, so the first
    ''' condition that holds wins, and the branches for columns 1, 3 and 4 also depend on whether
    ''' code cell 2 is empty. In the lookup branches the typed text is written only when a match is
    ''' found. Columns 2 and 3 pass unmatched text to Activation_FrmAL6, and column 4 calls it with
    ''' both search texts empty.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Any failing statement ends the edit. A failed lookup or conversion therefore stops
        ' the rest of the fill, and DS is emptied before leaving.
        On Error GoTo Check_Wafa_Error
        With DG
            ' Column 0 keeps the text only if Stock_V has a row whose Name is exactly that text.
            If Col = 0 And TextValue <> "" Then
                ' Single quotes are doubled so the text stays one SQL string literal; every query
                ' below escapes the same way.
                Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' The two layouts keep unit and color in different columns: 6 and 7 plus the
                    ' type from column 9 when Users_Check(11) is True, and 5 and 6 with no type
                    ' otherwise. Every Read_Balance call below follows this split, and column 18
                    ' is filled only when Users_CheckL(16) is True.
                    If Users_Check(11) = True Then
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
                ' DS.Clear empties every table in DS, so the row counts of the next edit see only
                ' their own query.
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' With no item code yet, column 1 accepts the text only if Stock_W has a row with
                ' that Name.
                Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then .Item(1, Row).Value = TextValue
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                ' Once a code is present, the typed text is ignored and column 1 is reset to the
                ' SGroup stored for that code. Appending "" turns a Nothing cell into an empty
                ' string before Replace.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' Code is matched with LIKE on the text anywhere, plus whatever SSP(1) appends.
                ' Only exactly one match fills the row, so both zero matches and several matches
                ' go to Activation_FrmAL6.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' An empty stock cell defaults to Users_Stock; a stock already chosen is kept.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' In layout Users_Check(11) True, column 9 holds the sell type, column 4 its
                    ' serial and column 8 the quantity.
                    If Users_Check(11) = True Then
                        ' DefType text is compared as a Boolean; a true default picks Type1 and
                        ' Serial1, otherwise Type2 and Serial2.
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        ' The quantity becomes 1 only when Val reads it as zero, so a quantity
                        ' typed before the code survives.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        ' A non-Nothing Users_ACC_T_VAT replaces the item's own VAT rate in column
                        ' 11.
                        If Users_ACC_T_VAT <> Nothing Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        ' The price depends on the type just placed in column 9, so this call must
                        ' follow the DefType choice.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' This layout has no type column: DefType still picks the serial, but the
                        ' price below is always asked for Type1.
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        ' Column 7 is the count in this layout and defaults to 1 when Val reads
                        ' zero.
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        ' Column 9 is the count times NumType, rounded to Users_Digits; for
                        ' example, 3 times 12 gives 36.
                        .Item(9, Row).Value = Math.Round((Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value)), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> Nothing Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    ' Read_KG, given DS, row 0 and column 9 (the type in one layout, the quantity
                    ' in the other), fills column 20, which SumNumbers multiplies by the quantity
                    ' into SumKg.
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    ' Sum_Qty derives the line total and refreshes both totals.
                    Sum_Qty(Col, Row)
                Else
                    ' DS is emptied first, then Activation_FrmAL6 gets the text as its first
                    ' argument with column 1's group and the row index.
                    DS.Clear()
                    Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Column 3 searches NameA or NameE for the text, but only while no code is set.
                ' With a code, an edit here falls through to a plain write. The fill mirrors the
                ' column 2 branch.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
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
                        If Users_ACC_T_VAT <> Nothing Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        .Item(9, Row).Value = Math.Round((Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value)), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> Nothing Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' Here the text goes in as the second argument, with the first left empty.
                    Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' _Check stays True unless the item is reached through a Stock_C row of Type "1",
                ' which makes Type2 apply.
                Dim _Check As Boolean = True
                ' Serials must match Serial1 or Serial2 exactly; only when none match is the text
                ' looked up as a color in Stock_C.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        ' The Stock_C row supplies the code that is reloaded from Stock_A. If
                        ' Stock_C has no row, Stock_A keeps the zero rows of the first query.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then _Check = False
                    End If
                End If
                ' Unlike columns 2 and 3, any number of matches is accepted and row 0 is used.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' For example, text equal to Serial2 sets Type2 and Serial2. Text found
                        ' only through Stock_C that equals neither serial stays in column 4, and
                        ' _Check picks the type.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If _Check Then .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Else .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> Nothing Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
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
                        .Item(9, Row).Value = Math.Round((Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value)), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> Nothing Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 5 And TextValue <> "" And .Item(2, Row).Value = "" And Users_Check(11) = True Then
                ' Column 5 works only in layout True and before a code is set. Stock_G is searched
                ' for a Serial containing the text, and exactly one row is needed.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & Replace(TextValue, "'", "''") & "%'", "Stock_G", DS)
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

                    ' Column 4 takes the row's BarCode rather than the typed text, and columns 15
                    ' to 17 take its note and two dates.
                    .Item(15, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Note").ToString
                    ' Dates are shown as yyyy/MM/dd. A value CDate cannot convert ends the
                    ' edit.
                    .Item(16, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date1").ToString), "yyyy/MM/dd")
                    .Item(17, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date2").ToString), "yyyy/MM/dd")

                    ' Stock_A for the code fills discount, VAT, NameE and the Read_KG value. With
                    ' no Stock_A row these stay as they were, but price and balance below still
                    ' run.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> Nothing Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' Only Type1 or Type2 is accepted. Any other text is replaced by the DefType
                    ' default; for example, a mistyped type becomes Type1 when DefType is true.
                    If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then .Item(9, Row).Value = TextValue Else If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Else .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    ' Price, balance and the Read_KG value all depend on the type, so each is
                    ' recomputed before Sum_Qty.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                .Item(Col, Row).Value = TextValue
                ' Val reads only the leading number, so "2.5*4" gives 2.5 times the 4 after the
                ' star, and column 8 becomes 10. With "2*3*4" the part after the first star reads
                ' as 3, giving 6.
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
            Else
                ' Every other edit, including a lookup column whose extra conditions fail, is
                ' stored as typed without a check.
                .Item(Col, Row).Value = TextValue
            End If
        End With
        ' Exit Sub keeps the normal path out of the handler, since each branch has already cleared
        ' DS.
        Exit Sub
Check_Wafa_Error:
        DS.Clear()
    End Sub

End Class
