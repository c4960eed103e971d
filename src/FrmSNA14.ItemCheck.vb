' Checks a value typed into one cell of the grid DG and fills the rest of that row from item
' lookups. The column number picks the branch: 0 and 1 are checked against Stock_V and Stock_W, 2,
' 3 and 4 find an item in Stock_A by code, name, serial or Stock_C colour, 9 changes the unit
' type, and 15 takes an "a*b" entry. Each lookup loads into DS through Read_To_DataSet and DS is
' cleared afterwards, even on error, so the next call starts with empty tables. Users_Check(11)
' selects one of two column layouts, which moves the serial, colour, quantity and unit columns
' between positions 4 and 9.
Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' TextValue is the text just entered at cell (Col, Row). A lookup that finds nothing leaves
    ''' the cell unchanged, except in columns 4, 15 and the final Else, which store the text as
    ''' typed.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' A runtime error anywhere below jumps to the handler at the end. Cells already written
        ' before the failure stay as they are, so a row can be left partly filled.
        On Error GoTo Check_Wafa_Error
        Dim With1 As DataGridView = DG
        ' Single quotes are doubled so the text can sit inside a quoted SQL literal, e.g. a'b
        ' becomes a''b. The raw TextValue, not this copy, is what gets written into cells and
        ' compared with column values.
        Dim TextSql As String = Replace(TextValue, "'", "''")
        ' Column 0 is written only when Stock_V has a row with exactly that Name, so an unknown
        ' value is dropped and the cell keeps its old text.
        If Col = 0 And TextValue <> "" Then
            Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & TextSql & "'", "Stock_V", DS)
            If DS.Tables("Stock_V").Rows.Count > 0 Then
                With1.Item(0, Row).Value = TextValue
                ' In the Users_Check(11) layout, Read_Balance receives columns 6, 7 and 9. In the
                ' other layout it receives columns 5 and 6 and an empty unit, matching where each
                ' layout keeps those values.
                If Users_Check(11) = True Then
                    If Users_CheckL(16) = True Then
                        With1.Item(18, Row).Value = Read_Balance(With1.Item(2, Row).Value, With1.Item(0, Row).Value, With1.Item(6, Row).Value, With1.Item(7, Row).Value, With1.Item(9, Row).Value, Pay.Text)
                    End If
                Else
                    If Users_CheckL(16) = True Then
                        With1.Item(18, Row).Value = Read_Balance(With1.Item(2, Row).Value, With1.Item(0, Row).Value, With1.Item(5, Row).Value, With1.Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
            End If
            ' DS is emptied so later branches and later calls do not see this Stock_V result.
            DS.Clear()
        ElseIf Col = 1 And TextValue <> "" And With1.Item(2, Row).Value = "" Then
            Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & TextSql & "'", "Stock_W", DS)
            If DS.Tables("Stock_W").Rows.Count > 0 Then
                With1.Item(1, Row).Value = TextValue
            End If
            DS.Clear()
        ElseIf Col = 1 And TextValue <> "" And With1.Item(2, Row).Value <> "" Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(With1.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                With1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
            End If
            DS.Clear()
        ElseIf Col = 2 And TextValue <> "" Then
            ' This is a substring match on Code, with whatever SSP(1) returns appended after the
            ' condition. Only a single hit fills the row. Zero or several hits, e.g. "12" matching
            ' both A12 and B120, go to Activation_FrmAL6 instead.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & TextSql & "%'" & SSP(1), "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count = 1 Then
                ' An empty column 0 is given Users_Stock before Read_Balance reads it further
                ' down.
                If With1.Item(0, Row).Value = "" Then
                    With1.Item(0, Row).Value = Users_Stock
                End If
                With1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                With1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                With1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                If Users_Check(11) = True Then
                    ' DefType is read as text and converted with CBool. "True" or a nonzero number
                    ' picks Type1 and Serial1, "False" or "0" picks Type2 and Serial2, and any
                    ' other text raises an error that lands in the handler.
                    If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
                        With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                    Else
                        With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                    End If
                    With1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    With1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    ' Column 8 becomes 1 when it reads as zero. Val("") is 0, so a blank cell
                    ' counts as zero, while a quantity the user already entered is kept.
                    If Val(With1.Item(8, Row).Value) = 0 Then
                        With1.Item(8, Row).Value = 1
                    End If
                    With1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    ' A nonzero Users_ACC_T_VAT overrides the item's own VAT for every row.
                    If Users_ACC_T_VAT <> 0 Then
                        With1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        With1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    End If
                    ' The unit price is computed from the code just written, the unit in column 9
                    ' and the header fields SCode, TSale, SolM and SMoney. Column 9 must therefore
                    ' be set before this call.
                    With1.Item(12, Row).Value = Get_UPrice(With1.Item(2, Row).Value, SCode.Text, With1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then
                        With1.Item(18, Row).Value = Read_Balance(With1.Item(2, Row).Value, With1.Item(0, Row).Value, With1.Item(6, Row).Value, With1.Item(7, Row).Value, With1.Item(9, Row).Value, Pay.Text)
                    End If
                Else
                    ' This is the second layout. Column 9 here is not a unit but a computed
                    ' amount, and the serial still follows DefType.
                    If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                    Else
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                    End If
                    With1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    With1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    If Val(With1.Item(7, Row).Value) = 0 Then
                        With1.Item(7, Row).Value = 1
                    End If
                    With1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                    ' Column 9 is column 7 times column 8, rounded to Users_Digits. For example,
                    ' 2.5 × 1.5 = 3.75 becomes 3.8 with one digit, since Math.Round rounds halves
                    ' to even by default.
                    With1.Item(9, Row).Value = Math.Round(Val(With1.Item(7, Row).Value) * Val(With1.Item(8, Row).Value), Users_Digits)
                    With1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        With1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        With1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    End If
                    ' In this layout the price is always asked for Type1, whatever DefType says.
                    With1.Item(12, Row).Value = Get_UPrice(With1.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then
                        With1.Item(18, Row).Value = Read_Balance(With1.Item(2, Row).Value, With1.Item(0, Row).Value, With1.Item(5, Row).Value, With1.Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
                With1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                ' Read_KG reads row 0 of DS, so it must run while DS still holds this Stock_A
                ' result, before the clear below.
                With1.Item(20, Row).Value = Read_KG(DS, 0, With1.Item(9, Row).Value)
                ' Sum_Qty runs only after every cell of the row has been filled, so it sees the
                ' final values.
                Sum_Qty(Col, Row)
            Else
                ' DS is emptied before the typed text goes to Activation_FrmAL6, passed as the
                ' first argument here and as the second in the name branch.
                DS.Clear()
                Activation_FrmAL6(TextValue, "", With1.Item(1, Row).Value, Row)
            End If
            DS.Clear()
        ElseIf Col = 3 And TextValue <> "" And With1.Item(2, Row).Value = "" Then
            ' This branch works like the code branch, but matches the text anywhere in either
            ' NameA or NameE. Again, only a single hit fills the row.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & TextSql & "%' Or [NameE] like '%" & TextSql & "%')" & SSP(1), "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count = 1 Then
                If With1.Item(0, Row).Value = "" Then
                    With1.Item(0, Row).Value = Users_Stock
                End If
                With1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                With1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                With1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                If Users_Check(11) = True Then
                    If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
                        With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                    Else
                        With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                    End If
                    With1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    With1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    If Val(With1.Item(8, Row).Value) = 0 Then
                        With1.Item(8, Row).Value = 1
                    End If
                    With1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        With1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        With1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    End If
                    With1.Item(12, Row).Value = Get_UPrice(With1.Item(2, Row).Value, SCode.Text, With1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then
                        With1.Item(18, Row).Value = Read_Balance(With1.Item(2, Row).Value, With1.Item(0, Row).Value, With1.Item(6, Row).Value, With1.Item(7, Row).Value, With1.Item(9, Row).Value, Pay.Text)
                    End If
                Else
                    If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                    Else
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                    End If
                    With1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    With1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    If Val(With1.Item(7, Row).Value) = 0 Then
                        With1.Item(7, Row).Value = 1
                    End If
                    With1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                    With1.Item(9, Row).Value = Math.Round(Val(With1.Item(7, Row).Value) * Val(With1.Item(8, Row).Value), Users_Digits)
                    With1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        With1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        With1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    End If
                    With1.Item(12, Row).Value = Get_UPrice(With1.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then
                        With1.Item(18, Row).Value = Read_Balance(With1.Item(2, Row).Value, With1.Item(0, Row).Value, With1.Item(5, Row).Value, With1.Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
                With1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                With1.Item(20, Row).Value = Read_KG(DS, 0, With1.Item(9, Row).Value)
                Sum_Qty(Col, Row)
            Else
                DS.Clear()
                Activation_FrmAL6("", TextValue, With1.Item(1, Row).Value, Row)
            End If
            DS.Clear()
        ElseIf Col = 4 And TextValue <> "" And With1.Item(2, Row).Value = "" Then
            ' P1 stays True unless the item was found through a Stock_C row whose Type is "1". In
            ' that case the unit taken later is Type2 instead of Type1.
            Dim P1 As Boolean = True
            ' An exact Serial1 or Serial2 match is tried first. Stock_C is consulted only when no
            ' item carries that serial.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & TextSql & "' Or [Serial2] = '" & TextSql & "')" & SSP(1), "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count = 0 Then
                Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & TextSql & "'", "Stock_C", DS)
                If DS.Tables("Stock_C").Rows.Count > 0 Then
                    ' The item is reloaded by the Code of the first Stock_C row. If Stock_C had no
                    ' row, Stock_A still holds the empty first result, so the check below falls
                    ' through to the Else.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then
                        P1 = False
                    End If
                End If
            End If
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                If With1.Item(0, Row).Value = "" Then
                    With1.Item(0, Row).Value = Users_Stock
                End If
                With1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                With1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                With1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                If Users_Check(11) = True Then
                    ' The typed text is compared with both serials to decide which unit applies. A
                    ' match that came through Stock_C equals neither, so the text itself goes into
                    ' column 4 and P1 picks the unit.
                    If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                        With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                    ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                        With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                    Else
                        With1.Item(4, Row).Value = TextValue
                        If P1 = True Then
                            With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                    End If
                    With1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    With1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    If Val(With1.Item(8, Row).Value) = 0 Then
                        With1.Item(8, Row).Value = 1
                    End If
                    With1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        With1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        With1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    End If
                    With1.Item(12, Row).Value = Get_UPrice(With1.Item(2, Row).Value, SCode.Text, With1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then
                        With1.Item(18, Row).Value = Read_Balance(With1.Item(2, Row).Value, With1.Item(0, Row).Value, With1.Item(6, Row).Value, With1.Item(7, Row).Value, With1.Item(9, Row).Value, Pay.Text)
                    End If
                Else
                    ' In the second layout, only the serial that matched matters. No unit is
                    ' chosen here, and the price below is asked for Type1.
                    If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                    ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                        With1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                    Else
                        With1.Item(4, Row).Value = TextValue
                    End If
                    With1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    With1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    If Val(With1.Item(7, Row).Value) = 0 Then
                        With1.Item(7, Row).Value = 1
                    End If
                    With1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                    With1.Item(9, Row).Value = Math.Round(Val(With1.Item(7, Row).Value) * Val(With1.Item(8, Row).Value), Users_Digits)
                    With1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                    If Users_ACC_T_VAT <> 0 Then
                        With1.Item(11, Row).Value = Users_ACC_T_VAT
                    Else
                        With1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                    End If
                    With1.Item(12, Row).Value = Get_UPrice(With1.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then
                        With1.Item(18, Row).Value = Read_Balance(With1.Item(2, Row).Value, With1.Item(0, Row).Value, With1.Item(5, Row).Value, With1.Item(6, Row).Value, "", Pay.Text)
                    End If
                End If
                With1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                With1.Item(20, Row).Value = Read_KG(DS, 0, With1.Item(9, Row).Value)
                Sum_Qty(Col, Row)
            Else
                ' An unmatched serial is still kept as typed, unlike the code and name branches,
                ' which hand off to Activation_FrmAL6.
                With1.Item(Col, Row).Value = TextValue
            End If
            DS.Clear()
        ElseIf Col = 9 And TextValue <> "" And With1.Item(2, Row).Value <> "" And Users_Check(11) = True Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(With1.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                ' The typed unit is accepted only if it equals Type1 or Type2. Anything else is
                ' replaced by the DefType default, so column 9 always holds one of the item's two
                ' units.
                If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                    With1.Item(9, Row).Value = TextValue
                Else
                    If CBool(DS.Tables("Stock_A").Rows(0).Item("DefType").ToString) Then
                        With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                    Else
                        With1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    End If
                End If
                ' Price, balance and weight all depend on the unit, so each is recomputed here
                ' before Sum_Qty.
                With1.Item(12, Row).Value = Get_UPrice(With1.Item(2, Row).Value, SCode.Text, With1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                If Users_CheckL(16) = True Then
                    With1.Item(18, Row).Value = Read_Balance(With1.Item(2, Row).Value, With1.Item(0, Row).Value, With1.Item(6, Row).Value, With1.Item(7, Row).Value, With1.Item(9, Row).Value, Pay.Text)
                End If
                With1.Item(20, Row).Value = Read_KG(DS, 0, With1.Item(9, Row).Value)
                Sum_Qty(Col, Row)
            End If
            DS.Clear()
        ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(With1.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
            With1.Item(Col, Row).Value = TextValue
            ' Val reads the text only up to the first non-numeric character, so "3*4" gives 3.
            ' Removing everything through the "*" leaves "4", and column 8 becomes 12, rounded to
            ' Users_Digits.
            With1.Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
        Else
            ' All other columns, and empty text in any column, are stored exactly as entered with
            ' no lookup. An empty entry therefore clears the cell.
            With1.Item(Col, Row).Value = TextValue
        End If
        Exit Sub
' The handler only empties DS and returns. No message is shown, and the row keeps whatever was
' written before the error.
Check_Wafa_Error:
        DS.Clear()
    End Sub

End Class
