' Checks a value typed into column Col of row Row of DG and, for the columns it knows, looks it up
' with Read_To_DataSet into DS before writing cells of that row. Columns 2, 3 and 4 find one
' Stock_A record by code, name or serial and copy its fields, the Get_UPrice result, the
' Read_Balance result and the Read_KG result into the row, using one of two column layouts chosen
' by Users_Check(11). Columns 0, 1 and 9 validate or replace the typed value, and column 15
' derives column 8 from an "a*b" expression. Every lookup branch clears DS when it ends, so values
' from the looked-up rows must be copied into cells before that clear. SqlText escapes each value
' spliced into the SQL text.
Partial Public Class FrmSNE14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Turns any value into text for a quoted SQL literal by doubling each single quote, so it's
    ''' becomes it''s and the quote does not end the literal early; Convert.ToString gives an empty
    ''' string for Nothing.
    ''' </summary>
    Private Function SqlText(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Branches on Col, and some branches also on whether column 2 of the row is already filled;
    ''' input that no branch claims, and empty text in most columns, is stored unchanged in its
    ''' cell.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Any failing statement ends the edit, and DS is emptied before leaving.
        On Error GoTo Check_Wafa_Error

        With Me.DG
            ' Column 0 text is stored only if a Stock_V row has that exact Name; otherwise the
            ' cell keeps its earlier value.
            If Col = 0 And Not TextValue = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText(TextValue) & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' The two Read_Balance calls read the same values from different columns
                    ' because the Users_Check(11) layout puts measure and color in 6 and 7 and
                    ' adds column 9, while the other layout uses 5 and 6 and passes an empty
                    ' string.
                    If Users_Check(11) Then
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Me.Pay.Text)
                    Else
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Me.Pay.Text)
                    End If
                End If
                ' Clearing here ensures no rows from this lookup remain in DS when the next edit
                ' runs a query.
                DS.Clear()
            ElseIf Col = 1 And Not TextValue = "" And .Item(2, Row).Value = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText(TextValue) & "'", "Stock_W", DS)
                If DS.Tables("Stock_W").Rows.Count > 0 Then .Item(1, Row).Value = TextValue
                DS.Clear()
            ElseIf Col = 1 And Not TextValue = "" And .Item(2, Row).Value <> "" Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, Row).Value) & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                DS.Clear()
            ElseIf Col = 2 And Not TextValue = "" Then
                ' Matches codes containing the typed text anywhere, so typing 12 finds both A12
                ' and 120; only a single match fills the row, and zero or several matches go to
                ' Activation_FrmAL6 instead.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlText(TextValue) & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' A blank column 0 takes Users_Stock so the later Read_Balance call has a
                    ' value to read there.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) Then
                        ' DefType picks which of the two type/serial pairs fills columns 9 and 4;
                        ' a DefType text that CBool cannot convert raises an error and jumps to
                        ' the handler.
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' Column 8 becomes 1 only when it reads as zero or blank, so a value
                        ' entered earlier survives re-selecting the item.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        ' A nonzero Users_ACC_T_VAT overrides the item's own VAT for every row.
                        If Not Users_ACC_T_VAT = 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        ' Priced with the type just written to column 9, so the type chosen from
                        ' DefType decides the price.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, Me.SCode.Text, .Item(9, Row).Value, Me.TSale.Text, Val(Me.SolM.Text), Me.SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Me.Pay.Text)
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If
                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' Here column 7 is the one defaulted to 1, and column 9 becomes column 7
                        ' times NumType rounded to Users_Digits, e.g. 1 and 12 give 12.
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1
                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        ' In this layout the price always uses the record's Type1, whatever
                        ' DefType says.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, Me.SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, Me.TSale.Text, Val(Me.SolM.Text), Me.SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Me.Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    ' Read_KG reads row 0 of DS, so it must run before DS is cleared.
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    ' Called last so it sees every cell this branch wrote.
                    Sum_Qty(Col, Row)
                Else
                    ' DS is emptied before Activation_FrmAL6 runs, so that call finds no rows from
                    ' this search; the clear after the If runs again once it returns.
                    DS.Clear()
                    Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And Not TextValue = "" And .Item(2, Row).Value = "" Then
                ' Searches both name columns for the typed text; as with codes, only exactly one
                ' match fills the row.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlText(TextValue) & "%' Or [NameE] like '%" & SqlText(TextValue) & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) Then
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) Then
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
                        If Not Users_ACC_T_VAT = 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, Me.SCode.Text, .Item(9, Row).Value, Me.TSale.Text, Val(Me.SolM.Text), Me.SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Me.Pay.Text)
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) Then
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
                        If Not Users_ACC_T_VAT = 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, Me.SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, Me.TSale.Text, Val(Me.SolM.Text), Me.SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Me.Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' The typed name goes in the second argument here, where the code search
                    ' passed its text in the first.
                    Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And Not TextValue = "" And .Item(2, Row).Value = "" Then
                ' Stays True unless the serial is found through Stock_C with Type "1"; it only
                ' matters when the typed text equals neither Serial1 nor Serial2.
                Dim Ds2 As Boolean = True
                ' Exact match on either serial first; if none, the text is tried as a Stock_C
                ' Color whose Code then selects the Stock_A record.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlText(TextValue) & "' Or [Serial2] = '" & SqlText(TextValue) & "')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlText(TextValue) & "'", "Stock_C", DS)
                    If DS.Tables("Stock_C").Rows.Count > 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(DS.Tables("Stock_C").Rows(0)("Code").ToString) & "'" & SSP(1), "Stock_A", DS)
                        ' A Stock_C Type of "1" makes the type in column 9 come from Type2 instead
                        ' of Type1.
                        If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then Ds2 = False
                    End If
                End If
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) Then
                        ' Comparing the text with each serial tells which serial matched, so the
                        ' paired type is used; a match found through Stock_C equals neither, so
                        ' the typed text itself becomes column 4.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If Ds2 Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            End If
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Not Users_ACC_T_VAT = 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, Me.SCode.Text, .Item(9, Row).Value, Me.TSale.Text, Val(Me.SolM.Text), Me.SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Me.Pay.Text)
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
                        If Not Users_ACC_T_VAT = 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        End If
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, Me.SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, Me.TSale.Text, Val(Me.SolM.Text), Me.SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Me.Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    ' When neither search finds a record, the typed text is kept as entered.
                    .Item(Col, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 9 And Not TextValue = "" And .Item(2, Row).Value <> "" And Users_Check(11) Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, Row).Value) & "'", "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' Text equal to either of the record's types is kept; anything else is
                    ' replaced by the DefType default.
                    If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If
                    End If
                    ' The price, the Read_Balance result and Read_KG are recomputed because each
                    ' depends on column 9.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, Me.SCode.Text, .Item(9, Row).Value, Me.TSale.Text, Val(Me.SolM.Text), Me.SMoney.Text, True)
                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Me.Pay.Text)
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 15 And Not TextValue = "" And Not TextValue.IndexOf("*") = -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) Then
                .Item(Col, Row).Value = TextValue
                ' Val reads the leading number and stops at the "*", and the part after the "*"
                ' gives the second factor: "2*3.5" gives 2 times 3.5, so column 8 becomes 7,
                ' rounded to Users_Digits.
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
            Else
                .Item(Col, Row).Value = TextValue
            End If
        End With
        Exit Sub
Check_Wafa_Error:
        ' Cells written before the error keep their new values; only DS is reset here.
        DS.Clear()
    End Sub

End Class
