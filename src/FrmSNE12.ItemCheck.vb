' Checks a value entered into one column of an item line and, when a lookup succeeds, fills the
' rest of that line from the stock tables. Check_Wafa picks a branch by the edited column. Columns
' 2, 3 and 4 look an item up by code, name or serial, and column 5 looks it up by a serial in
' Stock_G. Columns 0, 1, 9 and 15 check, correct or expand a single value. A matched item is
' written into the line in one of two layouts chosen by Users_Check(11), then price, balance and
' weight are derived and Sum_Qty is called; code, name and serial lookups that find no usable item
' hand the text to Activation_FrmAL6 instead.
Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TextValue is the entered text, and Col and Row are the indexes passed to DG's Item for every
    ''' read and write. Empty text never reaches a lookup: it falls through to the final branch,
    ''' which stores it unchanged.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' A failing statement stops the filling of the line, the error is shown and the lookup
        ' rows are cleared.
        On Error GoTo Check_Wafa_Err
        ' K is set only in the column 4 branch. True selects Type1 for a colour match, and False
        ' selects Type2.
        Dim K As Boolean
        With DG
            ' For column 0, the text is stored only when a Stock_V row has exactly that name;
            ' otherwise the cell keeps its previous value, and the balance below is still
            ' recomputed if the name matched.
            If Col = 0 And TextValue <> "" Then
                Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' Users_Check(11) picks the layout. When true, columns 6 and 7 hold mensure
                    ' and colour and column 9 holds the type. When false, mensure and colour sit
                    ' in columns 5 and 6, and Read_Balance gets "" in place of a type.
                    If Users_Check(11) = True Then
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then .Item(1, Row).Value = TextValue
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' Column 2 matches any code containing the text, with SSP(1) appended to the WHERE
                ' clause. Exactly one match is required, so "12" matching both "A12" and "B120"
                ' returns two rows and goes to Activation_FrmAL6 instead.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' A line with no stock yet gets Users_Stock.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' DefType is compared as text with True. A value reading true chooses
                        ' Type1 and Serial1; anything else chooses Type2 and Serial2.
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' An existing nonzero quantity in column 8 is kept; only an empty or zero
                        ' value becomes 1.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        ' A nonzero Users_ACC_T_VAT replaces the item's own VAT on the line.
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        ' The price is requested with the type just placed in column 9 plus the
                        ' form's SCode, TSale, SolM and SMoney values. Read_Balance on the next
                        ' line uses the same type.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' In the second layout, column 7 is the quantity, column 8 the item's
                        ' NumType, and column 9 their rounded product.
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        ' For example, quantity 3 and NumType 12 give 36 in column 9, rounded to
                        ' Users_Digits places. A NumType that Val cannot read counts as 0, so the
                        ' product is 0.
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        ' In this layout the price always uses Type1, whatever DefType holds,
                        ' because the line has no type column.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    ' Column 19 gets NameE in both layouts. Read_KG takes column 9, which is the
                    ' type in the first layout and the computed quantity in the second.
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    ' Sum_Qty is called only after a successful fill, and it receives the edited
                    ' column.
                    Sum_Qty(Col, Row)
                Else
                    ' On zero or several matches, DS is cleared first. Activation_FrmAL6 then gets
                    ' the typed code as its first argument, along with the line's group and row.
                    DS.Clear()
                    Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Column 3 runs only while the line has no code. It matches the text anywhere in
                ' NameA or NameE, needs exactly one row, and then fills the line just as the
                ' column 2 branch does.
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
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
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
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' Here the typed name goes as the second argument, with an empty first
                    ' argument, which is the reverse of the code branch.
                    Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Column 4 first looks for an exact Serial1 or Serial2 match, with K starting
                ' True.
                K = True
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                ' When no serial matches, the text is tried as an exact Stock_C colour. That row's
                ' Code reloads the Stock_A item, and a Type of "1" clears K. If Stock_C has no
                ' match, Stock_A still holds the empty first result, so the line goes to
                ' Activation_FrmAL6.
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then K = False
                    End If
                End If
                ' Unlike columns 2 and 3, any number of matches is accepted here, and the first
                ' row is used.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The serial cell takes whichever serial equals the text. A colour match
                        ' equals neither, so the text itself is stored, and K picks Type1 unless
                        ' the Stock_C row had Type "1".
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If K Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            End If
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' The same serial choice applies without a type column; in the colour case
                        ' the text is simply stored.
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
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' When neither a serial nor a colour matches, Activation_FrmAL6 opens with
                    ' both search strings empty.
                    Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 5 And TextValue <> "" And .Item(2, Row).Value = "" And Users_Check(11) = True Then
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & Replace(TextValue, "'", "''") & "%'", "Stock_G", DS)
                If DS.Tables("Stock_G").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    ' Group, code, name, barcode, mensure, colour, type, note and both dates come
                    ' from Stock_G here, not from Stock_A.
                    .Item(1, Row).Value = DS.Tables("Stock_G").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_G").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_G").Rows(0)("Name").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_G").Rows(0)("BarCode").ToString
                    .Item(6, Row).Value = DS.Tables("Stock_G").Rows(0)("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_G").Rows(0)("Color").ToString
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    .Item(9, Row).Value = DS.Tables("Stock_G").Rows(0)("Type").ToString
                    .Item(15, Row).Value = DS.Tables("Stock_G").Rows(0)("Note").ToString
                    ' Each date is read as text, converted with CDate, and shown as
                    ' day/month/year. Text that CDate cannot convert raises an error, which jumps
                    ' to the handler and leaves the line partly filled.
                    .Item(16, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0)("Date1").ToString), "dd/MM/yyyy")
                    .Item(17, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0)("Date2").ToString), "dd/MM/yyyy")
                    ' Stock_A is then read by the code just taken from Stock_G, only for NH, VAT,
                    ' NameE and weight. A missing item leaves those cells unchanged, while price
                    ' and balance are still computed.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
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
                    ' Price, balance and weight are recomputed for the type now in column 9.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                .Item(Col, Row).Value = TextValue
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
        ' Exit Sub keeps the normal path out of the handler below.
        Exit Sub
Check_Wafa_Err:
        ' Cells written before the failure keep their values; nothing in the handler restores
        ' them.
        DS.Clear()
        MsgBox(Err.Description)
    End Sub
End Class
