' Validates or resolves a value entered in one cell of DG and fills the rest of that row from the
' stock tables. Check_Wafa chooses a case from the column and from whether the row already has an
' item code in column 2. Store and group names are checked against Stock_V and Stock_W; codes,
' names and serials are searched in Stock_A, Stock_C and Stock_G. Code or name searches that match
' zero or several items, and serial searches that match none, hand over to Activation_FrmAL6 so
' the user can pick. Each case that fills item data calls Sum_Qty for the edited column, and DS is
' cleared after each lookup.
Partial Public Class FrmSNA5
    Inherits System.Windows.Forms.Form

#Region "Matrial  Search"
    ''' <summary>
    ''' The first matching branch wins, and several branches also test whether column 2 already
    ''' holds a code. Any case whose conditions fail, including any column given empty text, falls
    ''' to the final Else, which stores the text as it is. For example, clearing column 0 stores an
    ''' empty string, and typing a name into column 3 of a row that already has a code only stores
    ''' that text.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' A failed query, a missing column or a bad conversion stops the routine and the error
        ' reaches the caller. Only the two date cells below skip a value that cannot be converted.
        Dim XSerial As Boolean
        With DG
            ' Column 0 is accepted only if the name exists in Stock_V; otherwise the cell keeps
            ' its old value. After acceptance the balance in column 18 is read again, using the
            ' column layout that Users_Check(11) selects.
            If Col = 0 And TextValue <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & TextValue.Replace("'", "''") & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    If Users_Check(11) Then
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & TextValue.Replace("'", "''") & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then
                    .Item(1, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' The code search uses LIKE '%text%', so it matches the text anywhere in a code;
                ' for example, 12 matches both A120 and B12. Only a single match fills the row.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & TextValue.Replace("'", "''") & "%'" & SSP(1) & "", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then
                        ' The DefType text is converted to Boolean. Any text other than True or
                        ' False raises a conversion error, which reaches the caller.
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
                        ' Price and balance are read only after columns 0, 6, 7 and 9 are set,
                        ' because both calls take those cells as arguments.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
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
                        ' In the layout without Users_Check(11), the price is read with the item's
                        ' Type1, because column 9 holds a number.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    ' Read_KG gets DS and row 0, so DS is cleared only after this call.
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                Else
                    ' DS is cleared before the picker opens, because Activation_FrmAL6 reads into
                    ' DS too. The typed text goes to the picker as the code, and column 1 as the
                    ' group.
                    DS.Clear()
                    Call Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' The name search matches the text inside either NameA or NameE. The parentheses
                ' keep the OR together before SSP(1) is appended.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & TextValue.Replace("'", "''") & "%' Or [NameE] like '%" & TextValue.Replace("'", "''") & "%')" & SSP(1) & "", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then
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
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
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
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' No unique name match: the picker gets the text as its name and column 1 as
                    ' its group.
                    Call Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' XSerial starts True and turns False only when the value is found in Stock_C with
                ' Type "1". It decides between Type1 and Type2 when the text matches neither
                ' serial of the item.
                XSerial = True
                ' The serial lookup is an exact match on Serial1 or Serial2. Only if nothing
                ' matches is the text tried as a Color in Stock_C, and that row's Code then leads
                ' back to Stock_A.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & TextValue.Replace("'", "''") & "' Or [Serial2] = '" & TextValue.Replace("'", "''") & "')" & SSP(1) & "", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & TextValue.Replace("'", "''") & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & DS.Tables("Stock_C").Rows(0).Item("Code").ToString.Replace("'", "''") & "'" & SSP(1) & "", "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then XSerial = False
                    End If
                End If

                ' The first Stock_A row is used even if several items share the serial.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then
                        ' The unit follows whichever serial matched: Serial1 gives Type1 and
                        ' Serial2 gives Type2. A value found through Stock_C matches neither, so
                        ' column 4 keeps the typed text and XSerial picks the unit; a Stock_C row
                        ' with Type "1" gives Type2.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If XSerial Then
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
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' Without Users_Check(11) only column 4 depends on the match, because the
                        ' unit is not stored in this layout.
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
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' No match at all opens the picker with no code or name, only the group from
                    ' column 1.
                    Call Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 5 And TextValue <> "" And .Item(2, Row).Value = "" And Users_Check(11) Then
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & TextValue.Replace("'", "''") & "%'", "Stock_G", DS)
                If DS.Tables("Stock_G").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_G").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Name").ToString
                    .Item(4, Row).Value = DS.Tables("Stock_G").Rows(0).Item("BarCode").ToString
                    .Item(6, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Mensure").ToString
                    .Item(7, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Color").ToString
                    If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                    ' The unit comes from Stock_G's Type, not from the item's DefType.
                    .Item(9, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Type").ToString
                    .Item(15, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Note").ToString
                    Try
                        .Item(16, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date1").ToString), "yyyy/MM/dd")
                    Catch ex As InvalidCastException
                    End Try
                    Try
                        .Item(17, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date2").ToString), "yyyy/MM/dd")
                    Catch ex As InvalidCastException
                    End Try
                    ' NH, VAT, NameE and the Read_KG result come from Stock_A. If the code is not
                    ' found there, those columns keep their previous values, but the price and
                    ' balance below are still read.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If

                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Call Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                    End If
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) Then
                .Item(Col, Row).Value = TextValue
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub
#End Region

End Class
