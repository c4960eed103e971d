' Checks a value typed into a cell of DG and writes it, looking item-identifying entries up in the
' stock tables and filling the rest of the row from the matched record. Column 0 is checked
' against Stock_V. Column 1 is checked against Stock_W, or reset from the row's code. Columns 2, 3
' and 4 search Stock_A by code, name or serial, with Stock_C as a fallback for serials, and column
' 9 re-resolves the type of a row that already has a code. Every lookup loads into the shared DS
' through Read_To_DataSet and ends with DS.Clear, and a filled row is handed to Sum_Qty, which
' recomputes the line amount and then the form totals. Two column layouts are switched by
' Users_Check(11): when it is set, column 9 holds the type and column 8 is what the price in
' column 12 is multiplied by; otherwise column 9 is column 7 times column 8.
Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TextValue is the raw entry, and Col and Row locate the cell. Only the first matching branch
    ''' runs. An empty entry skips every lookup and reaches the final Else, so clearing a cell
    ''' stores an empty string. A column-0 name missing from Stock_V, or a column-1 name missing
    ''' from Stock_W, is not written by this routine at all.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Any runtime error jumps to the handler at the end, which clears DS and shows the error
        ' text; cells already filled before the error keep their new values.
        On Error GoTo Check_Wafa_Err
        ' Doubles each single quote so the text can sit inside the quoted SQL literals below, e.g.
        ' ab'c becomes ab''c.
        Dim SqlValue As String = Replace(TextValue, "'", "''")
        With DG
            If Col = 0 And TextValue <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlValue & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' Read_Balance receives measure and color from columns 6 and 7 in the
                    ' Users_Check(11) layout and from columns 5 and 6 otherwise; the type from
                    ' column 9 is passed only in the first layout. Column 18 is filled only when
                    ' Users_CheckL(16) is set.
                    If Users_Check(11) = True Then
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
                ' DS.Clear removes the rows of all its tables, so the shared DS holds nothing from
                ' this lookup once the branch ends.
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlValue & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then
                    .Item(Col, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                End If
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' Code is matched as a substring with LIKE '%...%', plus whatever SSP(1) appends.
                ' The row is filled only when exactly one record matches, so typing 12 when codes
                ' 120 and 312 both exist gives two rows and goes to Activation_FrmAL6 instead.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlValue & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' An empty column 0 takes Users_Stock as its default.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' DefType picks which of the two type/serial pairs fills columns 9 and 4.
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' A zero or empty column 8 becomes 1, so the amount Sum_Qty computes from
                        ' it is not zero; an existing count is kept.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        ' A non-zero Users_ACC_T_VAT overrides the item's own VAT rate in column
                        ' 11.
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        ' The price is fetched for the code and the type chosen just above,
                        ' together with the header fields SCode, TSale, SolM and SMoney.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' In this layout DefType chooses only the serial; no type column is
                        ' written.
                        If DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        ' Column 9 is column 7 times column 8, rounded to Users_Digits places;
                        ' e.g. 3 and a NumType of 12 give 36.
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        ' Here the price always uses Type1, whichever serial DefType chose.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    ' Read_KG reads record 0 of DS, so this call must come before DS.Clear; column
                    ' 20 is later multiplied into SumKg by SumNumbers.
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    ' Sum_Qty gets the entry column, which matches none of its special cases, so
                    ' it recomputes column 13 from the price and then rebuilds the totals.
                    Call Sum_Qty(Col, Row)
                Else
                    ' With zero or several matches DS is emptied first, and the typed code goes to
                    ' Activation_FrmAL6 as its first argument together with the row's group.
                    DS.Clear()
                    Call Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' Name search matches NameA or NameE by substring, with the same one-match rule as
                ' the code search.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlValue & "%' Or [NameE] like '%" & SqlValue & "%')" & SSP(1), "Stock_A", DS)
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
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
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
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' The name branch passes the text as the second argument, leaving the code
                    ' argument empty.
                    Call Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' DefType starts True and is set False only when the Stock_C record has Type "1";
                ' it decides the type only when the entry equals neither serial of the item.
                Dim DefType As Boolean = True
                ' Serials are matched exactly, not with LIKE, and the first returned record is
                ' used even if several match.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlValue & "' Or [Serial2] = '" & SqlValue & "')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    ' With no serial match, the text is tried as a Color in Stock_C, and that
                    ' record's Code reloads Stock_A.
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlValue & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        ' The Stock_A result of this reload is what the Rows.Count test below
                        ' sees.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then DefType = False
                    End If
                End If
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The typed text is compared with each serial to pick the matching type. A
                        ' text found only through Stock_C equals neither, so it is kept as typed
                        ' in column 4 and the type comes from DefType.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If DefType = True Then .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString Else .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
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
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                Else
                    ' If no record is found by serial or by color, the text is still stored,
                    ' unlike in the code and name branches.
                    .Item(4, Row).Value = TextValue
                End If
                DS.Clear()


            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) = True Then

                ' Runs only in the Users_Check(11) layout on a row with a code. A typed type is
                ' kept only if it equals Type1 or Type2; any other text is replaced by the default
                ' pair from DefType. For example, X typed for an item with types A and B becomes A
                ' when DefType is true. Price, balance and weight are then refreshed for the
                ' resulting type.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    ElseIf DS.Tables("Stock_A").Rows(0)("DefType").ToString = True Then
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                    Else
                        .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                    End If
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Call Sum_Qty(Col, Row)
                End If
                DS.Clear()


            ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                ' An entry such as 2*5 sets column 8, if it is zero, to 2 × 5 = 10. Val reads the
                ' number before the star, and Remove drops everything up to and including the star
                ' before the second Val.
                .Item(Col, Row).Value = TextValue
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)

            Else
                ' Every other case stores the text unchanged, including columns without lookups
                ' and empty entries.
                .Item(Col, Row).Value = TextValue
            End If
        End With
        ' Exit Sub keeps normal completion from falling into the error handler.
        Exit Sub
Check_Wafa_Err:
        ' DS is cleared here as well, since the error may occur between a load and its Clear.
        DS.Clear()
        MsgBox(Err.Description, MsgBoxStyle.Exclamation)
    End Sub

End Class
