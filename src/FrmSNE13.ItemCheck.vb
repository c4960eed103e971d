' Checks a value typed into one cell of the grid DG and, when it identifies a stock item, fills
' the rest of that row from stock tables. Check_Evdario chooses a branch from the column index and
' from whether column 2 already holds an item Code. Each lookup goes through Read_To_DataSet into
' the shared DataSet DS, and fields from the first returned row are copied into fixed column
' positions. Users_Check(11) selects one of two column layouts, and branches that fill or change
' an item reprice it with Get_UPrice and finish with Sum_Qty. DS is cleared after every lookup.
Imports ADODB
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE13
    Inherits Form

    ''' <summary>
    ''' Col and Row default to 0, so a call with only the text acts on column 0 of row 0. Under On
    ''' Error Resume Next a failing statement is skipped and the next one runs, so a row can end up
    ''' partly filled instead of the call raising an error.
    ''' </summary>
    Private Sub Check_Evdario(ByVal TextValue As String, Optional ByVal Col As Integer=0, Optional ByVal Row As Integer=0)
        On Error Resume Next

        Dim S As Boolean
        ' Single quotes are doubled so the text can sit inside the quoted SQL literals below;
        ' O'Neil becomes O''Neil.
        Dim SqlValue As String = Replace(TextValue, "'", "''")

        With DG
            ' A column 0 value is written only when a Stock_V row has exactly this Name; otherwise
            ' the cell keeps its earlier value.
            If Col = 0 And TextValue <> "" Then
                Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlValue & "'", "Stock_V", DS)
                ' DS.Clear removes rows but keeps tables, so Contains can be true for an empty
                ' table; that is why both tests are made.
                If DS.Tables.Contains("Stock_V") AndAlso DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' When Users_Check(11) is true, Mensure, Color and type sit in columns 6, 7
                    ' and 9. Otherwise Mensure and Color are in 5 and 6 with no type column, so
                    ' Read_Balance receives "" for the type.
                    If Users_Check(11) Then
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                End If

                DS.Clear()
            ElseIf (Col = 1 And TextValue <> "") And .Item(2, Row).Value = "" Then
                Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlValue & "'", "Stock_W", DS)
                If DS.Tables.Contains("Stock_W") AndAlso DS.Tables("Stock_W").Rows.Count > 0 Then .Item(1, Row).Value = TextValue
                DS.Clear()
            ElseIf (Col = 1 And TextValue <> "") And .Item(2, Row).Value <> "" Then
                ' When a code is present, the typed group is discarded and column 1 is set to the
                ' item's own SGroup, so group and code agree.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                DS.Clear()
            ElseIf (Col = 2 And TextValue <> "") Then
                ' Code is matched partially, with the SSP(1) clause appended. The row is filled
                ' only when exactly one item matches. Otherwise, for example when "12" finds both
                ' A12 and B120, the text goes to Activation_FrmAL6 as its first argument.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SqlValue & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' The stock column falls back to Users_Stock only when it is empty, so a stock
                    ' already chosen is kept.
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock

                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                    If Users_Check(11) Then
                        ' DefType selects the pair used for type and serial, either Type1 and
                        ' Serial1 or Type2 and Serial2.
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If

                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        ' Val reads an empty or non-numeric cell as 0, so column 8 becomes 1 only
                        ' then, and an amount already entered survives reselecting the item.
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1

                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        ' A non-zero Users_ACC_T_VAT overrides the item's own VAT.
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        ' The price depends on the code, the type just chosen in column 9 and the
                        ' form fields SCode, TSale, SolM (read as a number) and SMoney.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' In the other layout only the serial follows DefType, because this layout
                        ' has no type column.
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) = True Then
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        Else
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        End If

                        .Item(5, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(7, Row).Value) = 0 Then .Item(7, Row).Value = 1

                        .Item(8, Row).Value = DS.Tables("Stock_A").Rows(0)("NumType").ToString
                        ' Column 9 is column 7 times NumType, rounded to Users_Digits. For
                        ' example, 3 and 12 give 36, and 2.5 and 0.333 with two digits give 0.83.
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        ' Type1 is passed directly because column 9 in this layout holds the
                        ' product, not a type.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    ' Read_KG receives DS with row index 0 and the column 9 value, which is a type
                    ' in one layout and the product in the other.
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    ' Sum_Qty runs only after a complete fill.
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' This runs when there is no match or more than one match. The row's group and
                    ' index are passed along with the search text.
                    Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf (Col = 3 And TextValue <> "") And .Item(2, Row).Value = "" Then
                ' A name is searched partially in both NameA and NameE, and exactly one match is
                ' required. This branch runs only while column 2 is empty; with a code present,
                ' column 3 edits fall through to the final Else.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SqlValue & "%' Or [NameE] like '%" & SqlValue & "%')" & SSP(1), "Stock_A", DS)

                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock

                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                    ' The fill below repeats the code-search branch column for column.
                    If Users_Check(11) Then
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) = True Then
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
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) = True Then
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
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' Here the text is passed as the second argument, unlike the code search.
                    Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf (Col = 4 And TextValue <> "") And (.Item(2, Row).Value = "") Then
                ' S starts True and becomes False only when the text is found as a Stock_C Color
                ' whose Type is "1". That switches the fallback type choice below to Type2.
                S = True
                ' A serial is matched exactly against both Serial1 and Serial2.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SqlValue & "' Or [Serial2] = '" & SqlValue & "')" & SSP(1), "Stock_A", DS)

                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    ' As a fallback, the text is treated as a Stock_C Color, and the Stock_A item
                    ' with that row's Code is loaded.
                    Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SqlValue & "'", "Stock_C", DS)
                    If DS.Tables.Contains("Stock_C") AndAlso DS.Tables("Stock_C").Rows.Count > 0 Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0)("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0)("Type").ToString = "1" Then S = False
                    End If
                End If

                ' A match from either route fills the row the same way.
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock

                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0)("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0)("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                    If Users_Check(11) Then
                        ' In this layout the type follows whichever serial matched, not DefType.
                        If TextValue = DS.Tables("Stock_A").Rows(0)("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0)("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0)("Serial2").ToString
                        Else
                            ' Text reached through Stock_C matches neither serial, so the text
                            ' itself is kept as the serial and S picks the type.
                            .Item(4, Row).Value = TextValue
                            If S = True Then .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString Else .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If

                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0)("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0)("Color").ToString
                        If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1

                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Else
                        ' The other layout keeps the matched serial, or the typed text, without
                        ' choosing a type.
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
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' When nothing is found, both search texts are passed empty.
                    Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()

            ElseIf (Col = 5 And TextValue <> "") And .Item(2, Row).Value = "" And Users_Check(11) Then

                ' Column 5 lookups run only in the Users_Check(11) layout and only without a code.
                ' They match the Stock_G Serial partially and need exactly one row; otherwise the
                ' text is not written at all.
                Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & SqlValue & "%'", "Stock_G", DS)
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
                    ' CDate parses the stored text, and Format rewrites it as day/month/year.
                    .Item(16, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0)("Date1").ToString), "dd/MM/yyyy")
                    .Item(17, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0)("Date2").ToString), "dd/MM/yyyy")

                    ' A second lookup supplies NH, VAT, NameE and column 20 from Stock_A. If it
                    ' finds nothing those cells are left as they were, but pricing and Sum_Qty
                    ' still run.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0)("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then .Item(11, Row).Value = Users_ACC_T_VAT Else .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0)("VAT").ToString
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0)("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If

                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    ' Read_Balance uses the same columns 6, 7 and 9 as the main layout.
                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf (Col = 9 And TextValue <> "") And .Item(2, Row).Value <> "" And Users_Check(11) Then

                ' In the main layout, a column 9 edit on a row with a code is checked against the
                ' item's two types. Without Users_Check(11) it falls through to the final Else.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' A typed type is kept only when it equals Type1 or Type2. For example, with
                    ' Type1 "Box", Type2 "Piece" and DefType true, typing "Pack" gives "Box".
                    If TextValue = DS.Tables("Stock_A").Rows(0)("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If CBool(DS.Tables("Stock_A").Rows(0)("DefType").ToString) = True Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString
                        End If
                    End If

                    ' Price, balance and column 20 are recomputed because they depend on the type
                    ' in column 9.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) Then
                .Item(Col, Row).Value = TextValue
                ' Val reads only the leading number and Remove drops everything through the first
                ' "*". So "2*5" gives 2 × 5 = 10 in column 8, and "2*3*4" gives 2 × 3 = 6.
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
            Else
                ' Every other case stores the text as typed: empty text, columns without a branch,
                ' and columns 5 and 9 outside the main layout.
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub
End Class
