' Checks one edited cell of the DG grid against the stock tables and copies the matching item's
' details into the rest of that row. Check_Wafa is the single entry point. The edited column picks
' the lookup: store name, group, code, name, serial, batch serial, type or a quantity expression.
' Every query loads into the shared DataSet DS, and each branch clears DS when done.
' Users_Check(11) switches between two column layouts. After an item is filled, the row is
' repriced with Get_UPrice, given a balance by Read_Balance when Users_CheckL(16) allows it, and
' passed to Sum_Qty.
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Compatibility
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE15

    ''' <summary>
    ''' Receives the new text for cell (Col, Row), and Col chooses one branch below. Store and group
    ''' lookups that find nothing write nothing, so the typed value is not copied into the cell.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Any failing statement ends the edit, and DS is emptied before leaving.
        On Error GoTo Check_Wafa_Error
        ' Doubling single quotes keeps the typed text inside the quoted SQL literals built below;
        ' for example a'b becomes a''b.
        Dim SafeText As String = Replace(TextValue, "'", "''")
        With DG
            ' Set only by the column-4 branch. True makes a serial that is not one of the item's
            ' own pick Type1. False (a Stock_C row whose Type is "1") picks Type2.
            Dim IsFresh As Boolean
            ' Column 0 takes a store name, which is accepted only if Stock_V has a row with
            ' exactly that Name.
            If Col = 0 And TextValue <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SafeText & "'", "Stock_V", DS)
                If DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' Users_Check(11) selects the wide layout, where measure, colour and type sit
                    ' in columns 6, 7 and 9. Otherwise measure and colour are columns 5 and 6 and
                    ' an empty type goes to Read_Balance. Column 18 holds the balance only when
                    ' Users_CheckL(16) is set.
                    If Users_Check(11) Then
                        If Users_CheckL(16) Then
                            .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                        End If
                    Else
                        If Users_CheckL(16) Then
                            .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                        End If
                    End If
                End If
                ' DS.Clear removes the rows of every table in the shared DataSet, so the next edit
                ' starts with empty tables.
                DS.Clear()
            Else
                ' While the row has no item code, a group typed in column 1 must exist by Name in
                ' Stock_W.
                If Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SafeText & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count > 0 Then
                        .Item(1, Row).Value = TextValue
                    End If
                    DS.Clear()
                ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                    ' Once a code is present, the group follows the item: whatever was typed,
                    ' column 1 is overwritten with that code's SGroup from Stock_A.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    End If
                    DS.Clear()
                ElseIf Col = 2 And TextValue <> "" Then
                    ' Column 2 searches codes by substring, with SSP(1) appended to the WHERE
                    ' clause. The row is filled only when exactly one item matches, so typing 12
                    ' when both 120 and 512 exist falls through to Activation_FrmAL6.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & SafeText & "%'" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 1 Then
                        ' The store cell defaults to Users_Stock only when it is empty, so a store
                        ' already chosen is kept.
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) Then
                            ' The DefType text is converted to Boolean for this test. True selects
                            ' Type1 with Serial1, false selects Type2 with Serial2. Text that
                            ' cannot convert raises an error and lands in the handler.
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            End If
                            .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                            .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                            ' Quantity starts at 1 only when the cell reads as zero or blank, so
                            ' picking an item again keeps a quantity already entered.
                            If Val(.Item(8, Row).Value) = 0 Then .Item(8, Row).Value = 1
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            ' A non-zero Users_ACC_T_VAT overrides the item's own VAT rate.
                            If Users_ACC_T_VAT <> 0 Then
                                .Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            End If
                            ' The price is looked up after column 9 is set because the chosen type
                            ' is one of its inputs, together with the header fields SCode, TSale,
                            ' SolM and SMoney.
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) Then
                                .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                            End If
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
                            ' In the narrow layout, column 9 is column 7 times NumType, rounded to
                            ' Users_Digits places. For example, 3 and 12 give 36, and 2.5 and
                            ' 0.333 with 2 digits give 0.83.
                            .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                            .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                            If Users_ACC_T_VAT <> 0 Then
                                .Item(11, Row).Value = Users_ACC_T_VAT
                            Else
                                .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                            End If
                            ' The narrow layout prices with Type1 whatever DefType chose for the
                            ' serial.
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) Then
                                .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                            End If
                        End If
                        ' Column 19 gets NameE, and column 20 gets Read_KG's result for row 0 of
                        ' DS and the current column 9 value. Sum_Qty is then called with the
                        ' edited column and row.
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                        Call Sum_Qty(Col, Row)
                    Else
                        ' On no match or several matches, DS is emptied and Activation_FrmAL6
                        ' opens with the typed text as its first argument and the row's group.
                        DS.Clear()
                        Call Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                    End If
                    ' The fill is complete here, with Read_KG and Sum_Qty already run, so the
                    ' loaded rows are no longer needed in this method.
                    DS.Clear()
                ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' Column 3 matches the text inside NameA or NameE. The OR is bracketed, so
                    ' anything SSP(1) appends applies to both alternatives. As with codes, only a
                    ' single match fills the row.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & SafeText & "%' Or [NameE] like '%" & SafeText & "%')" & SSP(1), "Stock_A", DS)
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
                            If Users_CheckL(16) Then
                                .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                            End If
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
                            If Users_CheckL(16) Then
                                .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                            End If
                        End If
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                        Call Sum_Qty(Col, Row)
                    Else
                        DS.Clear()
                        ' Here the typed text is passed as the second argument instead of the
                        ' first.
                        Call Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                    ' Column 4 needs an exact serial match. When several items share the serial,
                    ' the first returned row is used.
                    IsFresh = True
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & SafeText & "' Or [Serial2] = '" & SafeText & "')" & SSP(1), "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        ' With no Serial1/Serial2 match, the text is tried against Stock_C's Color
                        ' field. A hit reloads Stock_A by that row's Code, and a Type of "1"
                        ' switches the later type choice to Type2.
                        Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & SafeText & "'", "Stock_C", DS)
                        If DS.Tables("Stock_C").Rows.Count > 0 Then
                            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                            If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then IsFresh = False
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                        .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                        .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                        .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) Then
                            ' Text equal to one of the item's own serials picks the matching type.
                            ' A serial found only through Stock_C keeps the typed text in column 4
                            ' and takes its type from IsFresh.
                            If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                            ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                                .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                            Else
                                .Item(4, Row).Value = TextValue
                                If IsFresh Then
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
                            If Users_CheckL(16) Then
                                .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                            End If
                        Else
                            ' The narrow layout has no type column to set, so only the serial
                            ' shown in column 4 depends on which serial matched.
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
                            ' As in the other narrow-layout branches, the price uses Type1.
                            .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                            If Users_CheckL(16) Then
                                .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                            End If
                        End If
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                        Call Sum_Qty(Col, Row)
                    Else
                        DS.Clear()
                        ' Nothing matched by serial or through Stock_C, so Activation_FrmAL6 opens
                        ' with both search texts empty.
                        Call Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 5 And TextValue <> "" And .Item(2, Row).Value = "" And Users_Check(11) Then
                    ' Column 5 works only in the wide layout and searches Stock_G serials by
                    ' substring. Exactly one match is required; with none or several, nothing is
                    ' written.
                    Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & SafeText & "%'", "Stock_G", DS)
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
                        ' Date1 and Date2 are parsed with CDate and shown as dd/MM/yyyy. Text that
                        ' is not a date raises an error and exits through the handler, leaving the
                        ' cells already written in place.
                        .Item(16, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date1").ToString), "dd/MM/yyyy")
                        .Item(17, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date2").ToString), "dd/MM/yyyy")
                        ' Tax, NameE and weight come from Stock_A, read by the code just taken
                        ' from Stock_G. If that code is absent, columns 10, 11, 19 and 20 keep
                        ' their old values, but pricing still runs.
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
                        ' The price uses the type taken from Stock_G's Type column rather than a
                        ' DefType choice.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then
                            .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                        End If
                        Call Sum_Qty(Col, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count > 0 Then
                        ' Column 9 accepts only one of the item's two types, and anything else
                        ' reverts to the DefType default. For example, a type the item lacks
                        ' restores Type1 when DefType is true.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                            .Item(9, Row).Value = TextValue
                        Else
                            If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            Else
                                .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            End If
                        End If
                        ' A new type changes price, balance and weight, so all three are
                        ' recomputed before Sum_Qty.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then
                            .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                        End If
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                        Call Sum_Qty(Col, Row)
                    End If
                    DS.Clear()
                ElseIf Col = 15 And TextValue <> "" And (TextValue.IndexOf("*") <> -1) And Val(.Item(8, Row).Value) = 0 And Users_Check(11) Then
                    .Item(Col, Row).Value = TextValue
                    .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
                Else
                    ' Any other column, empty text, or a branch whose conditions fail stores the
                    ' text unchanged.
                    .Item(Col, Row).Value = TextValue
                End If
            End If
        End With
        ' Successful paths leave here, so the handler's clear runs only after an error.
        Exit Sub
Check_Wafa_Error:
        DS.Clear()
    End Sub
End Class
