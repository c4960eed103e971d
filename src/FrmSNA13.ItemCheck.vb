' Resolves text typed into one of DG's columns into item data and writes it into the row.
' Check_Wafa chooses a branch by column and by whether column 2 already holds a code. Columns 0
' and 1 must match a name in Stock_V or Stock_W. Columns 2 to 5 search for an item by code, name,
' serial, color or Stock_G serial, and column 9 must match one of the item's unit types. A match
' fills the group, code, names, serial, unit, default quantity, VAT, price, balance and weight,
' then calls Sum_Qty; when the code, name or serial search (columns 2–4) fails, Activation_FrmAL6
' takes over for a manual pick.
Imports System.Data.SqlClient
Imports System.Math
Partial Public Class FrmSNA13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Col and Row name the edited cell. An empty TextValue skips every lookup and falls through to
    ''' the final branch, which stores it as is. Under On Error Resume Next a failing query or
    ''' conversion is skipped, so cells that step would have written keep their old values.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        On Error Resume Next
        ' THAL_H decides between Type1 (True) and Type2 (False) when a serial search falls back to
        ' a Stock_C color.
        Dim THAL_H As Boolean
        With DG
            ' The store name is accepted only if Stock_V has a row with that exact Name; otherwise
            ' column 0 stays unchanged. After a change, the balance in column 18 is reread for the
            ' new store.
            If Col = 0 And TextValue <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_V", DS)
                If DS.Tables.Contains("Stock_V") AndAlso DS.Tables("Stock_V").Rows.Count > 0 Then
                    .Item(0, Row).Value = TextValue
                    ' The two layouts differ. Under Users_Check(11), unit and color are in columns
                    ' 6 and 7 and the type is in column 9. Otherwise unit and color are in columns
                    ' 5 and 6, and no type is passed.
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
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value = "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                If DS.Tables.Contains("Stock_W") AndAlso DS.Tables("Stock_W").Rows.Count > 0 Then
                    .Item(1, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And .Item(2, Row).Value <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                End If
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' The code search is a substring match, so "A1" also finds "XA12". Only exactly
                ' one hit fills the row. Zero or several hits open the FrmALA6 picker with the
                ' text as the code filter.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 1 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then
                        ' DefType's text is converted to Boolean and chooses Type1 with Serial1,
                        ' or Type2 with Serial2.
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        .Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        .Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        ' The quantity in column 8 defaults to 1 only when it is empty or zero.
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
                        ' Example: column 7 = 2 and NumType = 6 give 12 in column 9, rounded to
                        ' Users_Digits places.
                        .Item(9, Row).Value = Math.Round(Val(.Item(7, Row).Value) * Val(.Item(8, Row).Value), Users_Digits)
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        ' In this layout the price always uses Type1, whatever DefType says.
                        .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) Then
                            .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                        End If
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    ' Read_KG is given DS, row index 0 and the type now in column 9.
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    ' DS is cleared before the picker so that its own Stock_A query starts empty.
                    ' Activation_FrmAL6 does nothing unless Users_CheckL(11) is set, and then
                    ' column 2 keeps its old value.
                    DS.Clear()
                    Call Activation_FrmAL6(TextValue, "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' The name search matches NameA or NameE by substring, and only runs while no code
                ' is set. The same single-match rule applies, and on failure the text is passed to
                ' the picker as the name filter.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 1 Then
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
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    Call Activation_FrmAL6("", TextValue, .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And TextValue <> "" And .Item(2, Row).Value = "" Then
                ' THAL_H starts True, so Type1 is used unless the color path below says otherwise.
                THAL_H = True
                ' The serial search needs an exact match on Serial1 or Serial2. If nothing
                ' matches, the text is tried as a color in Stock_C, and the item is loaded by that
                ' color row's Code.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                    If DS.Tables.Contains("Stock_C") AndAlso DS.Tables("Stock_C").Rows.Count > 0 Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        ' A Stock_C Type of "1" makes the row take Type2. Any other Type leaves
                        ' THAL_H True.
                        If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then THAL_H = False
                    End If
                End If
                ' Unlike the code and name searches, any number of matches is accepted here, and
                ' the first row is used.
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    If .Item(0, Row).Value = "" Then .Item(0, Row).Value = Users_Stock
                    .Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) Then
                        ' When the typed text equals one of the item's serials, that serial
                        ' decides the type. Otherwise, on the color path, the text itself is kept
                        ' as the serial and THAL_H chooses the type.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            .Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            .Item(4, Row).Value = TextValue
                            If THAL_H Then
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
                        If Users_CheckL(16) Then
                            .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(5, Row).Value, .Item(6, Row).Value, "", Pay.Text)
                        End If
                    End If
                    .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    ' When no item is found at all, the picker opens filtered only by the row's
                    ' group.
                    Call Activation_FrmAL6("", "", .Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 5 And TextValue <> "" And .Item(2, Row).Value = "" And Users_Check(11) Then
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & Replace(TextValue, "'", "''") & "%'", "Stock_G", DS)
                ' A single Stock_G hit fills the row directly from Stock_G, including the note in
                ' column 15 and both dates. Zero or several hits leave the row unchanged and do
                ' not open the picker.
                If DS.Tables.Contains("Stock_G") AndAlso DS.Tables("Stock_G").Rows.Count = 1 Then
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
                    ' Date1 and Date2 are parsed with CDate and stored as yyyy/MM/dd text. If a
                    ' value fails to parse, the error is skipped and that cell keeps its previous
                    ' content.
                    .Item(16, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date1").ToString), "yyyy/MM/dd")
                    .Item(17, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date2").ToString), "yyyy/MM/dd")
                    ' Stock_A is read by the code taken from Stock_G, but only for NH, VAT, the
                    ' English name and the weight.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                        .Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then
                            .Item(11, Row).Value = Users_ACC_T_VAT
                        Else
                            .Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        End If
                        .Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    End If
                    ' Price and balance use the type taken from Stock_G, even if the Stock_A
                    ' lookup found nothing.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then
                        .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    End If
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And .Item(2, Row).Value <> "" And Users_Check(11) Then
                ' Changing the unit type requires a code, and the item is reloaded to get its two
                ' allowed types.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, Row).Value & "", "'", "''") & "'", "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' The typed text is kept only if it equals Type1 or Type2. Anything else falls
                    ' back to the type that DefType selects.
                    If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                        .Item(9, Row).Value = TextValue
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString Then
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                        Else
                            .Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                    End If
                    ' Price, balance and weight are refreshed for the chosen type, then totals are
                    ' recomputed.
                    .Item(12, Row).Value = Get_UPrice(.Item(2, Row).Value, SCode.Text, .Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) Then
                        .Item(18, Row).Value = Read_Balance(.Item(2, Row).Value, .Item(0, Row).Value, .Item(6, Row).Value, .Item(7, Row).Value, .Item(9, Row).Value, Pay.Text)
                    End If
                    .Item(20, Row).Value = Read_KG(DS, 0, .Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(.Item(8, Row).Value) = 0 And Users_Check(11) Then
                .Item(Col, Row).Value = TextValue
                .Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
            Else
                ' Every case not handled above stores TextValue unchanged. That includes empty
                ' text, column 5 without Users_Check(11), and column 15 without a "*".
                .Item(Col, Row).Value = TextValue
            End If
        End With
    End Sub

End Class
