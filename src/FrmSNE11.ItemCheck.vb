' Resolves text typed into a grid cell against the stock tables and fills the rest of the row from
' the record found. Check_Wafa branches on the column. Warehouse and group names are checked
' against Stock_V and Stock_W. Code, name and serial searches use Stock_A, with the serial search
' falling back to Stock_C, and a batch serial searches Stock_G. When a code or name search gives
' anything but one match, or a serial search finds none, control passes to Activation_FrmAL6 so
' the user can choose. All lookups share DS, cleared after each one, and the item-filling branches
' for columns 2, 3, 4, 5 and 9 end with Sum_Qty.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Imports CrystalDecisions.CrystalReports.Engine
Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Called by PSetCellValue for text columns and combo values; it can call Activation_FrmAL6 in
    ''' turn. For columns 0 and 1 the typed text is kept only if the name exists. In other branches
    ''' it is replaced by data from the found record, or stored as typed in the final Else.
    ''' </summary>
    Private Sub Check_Wafa(ByVal TextValue As String, ByVal Col As Integer, ByVal Row As Integer)
        ' Errors are skipped one statement at a time, so a failed query or CDate leaves the row
        ' partly filled instead of stopping.
        On Error Resume Next
        Dim DG1 As DataGridView, TA As Boolean
        ' DG1 is only a second reference to DG, so every write lands in DG.
        DG1 = DG
        ' Empty text for column 0 skips this branch, falls to the final Else below and clears the
        ' cell.
        If Col = 0 And TextValue <> "" Then
            ' Warehouse names must match Stock_V exactly. Quotes are doubled so a name with an
            ' apostrophe stays inside the SQL literal.
            Call Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_V", DS)
            If DS.Tables.Contains("Stock_V") AndAlso DS.Tables("Stock_V").Rows.Count > 0 Then
                DG1.Item(0, Row).Value = TextValue
                ' A new warehouse changes the available balance, so column 18 is recomputed. With
                ' Users_Check(11) set, columns 6 and 7 and unit 9 are passed; otherwise columns 5
                ' and 6 are passed with no unit.
                If Users_Check(11) = True Then
                    If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay.Text)
                Else
                    If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay.Text)
                End If
            End If
            DS.Clear()
        Else
            ' With no item code yet the group may change, but it must exist in Stock_W. A name
            ' that is not found leaves the old group in place.
            If Col = 1 And TextValue <> "" And DG1.Item(2, Row).Value = "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(TextValue, "'", "''") & "'", "Stock_W", DS)
                If DS.Tables.Contains("Stock_W") AndAlso DS.Tables("Stock_W").Rows.Count > 0 Then
                    DG1.Item(1, Row).Value = TextValue
                End If
                DS.Clear()
            ElseIf Col = 1 And TextValue <> "" And DG1.Item(2, Row).Value <> "" Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(DG1.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                End If
                DS.Clear()
            ElseIf Col = 2 And TextValue <> "" Then
                ' The code search is a substring match limited by SSP(1), so "12" also finds
                ' "A123".
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] like '%" & Replace(TextValue, "'", "''") & "%'" & SSP(1), "Stock_A", DS)
                ' Only a single match fills the row; zero or several matches open the dialog with
                ' the typed text as the code term. Example: "12" matching A12 and B123 returns two
                ' rows, so FrmALE6 opens.
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 1 Then
                    ' This fill repeats the one in Activation_FrmAL6 and the branches below, so
                    ' change them together. The Users_Check(11) layout and the other layout put
                    ' mensure, colour, quantity and the computed column 9 in different columns.
                    If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                    DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' Comparing the DefType string with True converts it to Boolean, which
                        ' selects the Type1/Serial1 or Type2/Serial2 pair.
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(DG1.Item(8, Row).Value) = 0 Then DG1.Item(8, Row).Value = 1
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then DG1.Item(11, Row).Value = Users_ACC_T_VAT Else DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode.Text, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(DG1.Item(7, Row).Value) = 0 Then DG1.Item(7, Row).Value = 1
                        DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        DG1.Item(9, Row).Value = Math.Round(Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value), Users_Digits)
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then DG1.Item(11, Row).Value = Users_ACC_T_VAT Else DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    DG1.Item(20, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    ' DS is cleared before the dialog call because Activation_FrmAL6 reads into
                    ' the same DS and counts its rows.
                    DS.Clear()
                    Call Activation_FrmAL6(TextValue, "", DG1.Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 3 And TextValue <> "" And DG1.Item(2, Row).Value = "" Then
                ' The name search matches NameA or NameE by substring and runs only while the row
                ' has no code. Once a code is set, typed text for column 3 is stored as it stands
                ' by the final Else.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([NameA] like '%" & Replace(TextValue, "'", "''") & "%' Or [NameE] like '%" & Replace(TextValue, "'", "''") & "%')" & SSP(1), "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 1 Then
                    If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                    DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(DG1.Item(8, Row).Value) = 0 Then DG1.Item(8, Row).Value = 1
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then DG1.Item(11, Row).Value = Users_ACC_T_VAT Else DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode.Text, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay.Text)
                    Else
                        If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        Else
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        End If
                        DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(DG1.Item(7, Row).Value) = 0 Then DG1.Item(7, Row).Value = 1
                        DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        DG1.Item(9, Row).Value = Math.Round(Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value), Users_Digits)
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then DG1.Item(11, Row).Value = Users_ACC_T_VAT Else DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    DG1.Item(20, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    Call Activation_FrmAL6("", TextValue, DG1.Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 4 And TextValue <> "" And DG1.Item(2, Row).Value = "" Then
                TA = True
                ' The serial search is exact on Serial1 or Serial2. TA starts True, meaning Type1,
                ' unless a colour record says otherwise.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where ([Serial1] = '" & Replace(TextValue, "'", "''") & "' Or [Serial2] = '" & Replace(TextValue, "'", "''") & "')" & SSP(1), "Stock_A", DS)
                ' When no serial matched, the typed text is looked up as a Stock_C colour entry,
                ' which supplies the item Code. A Type of "1" there sets TA to False, so the row
                ' uses Type2.
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count = 0 Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Replace(TextValue, "'", "''") & "'", "Stock_C", DS)
                    If DS.Tables.Contains("Stock_C") AndAlso DS.Tables("Stock_C").Rows.Count > 0 Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(DS.Tables("Stock_C").Rows(0).Item("Code").ToString, "'", "''") & "'" & SSP(1), "Stock_A", DS)
                        If DS.Tables("Stock_C").Rows(0).Item("Type").ToString = "1" Then TA = False
                    End If
                End If
                ' Unlike the code and name searches, any number of matches is accepted and the
                ' first row is used. With none, the dialog opens with only the group.
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                    DG1.Item(1, Row).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    DG1.Item(2, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    DG1.Item(3, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The unit follows whichever serial matched. When the item came through
                        ' Stock_C neither matches, so column 4 keeps the typed text and TA chooses
                        ' the unit.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            DG1.Item(4, Row).Value = TextValue
                            If TA = True Then DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Else DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                        End If
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        DG1.Item(7, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(DG1.Item(8, Row).Value) = 0 Then DG1.Item(8, Row).Value = 1
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then DG1.Item(11, Row).Value = Users_ACC_T_VAT Else DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode.Text, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay.Text)
                    Else
                        ' The other layout has no unit column, so only column 4 is chosen here,
                        ' and the price below still uses Type1.
                        If TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString Then
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                        ElseIf TextValue = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then
                            DG1.Item(4, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        Else
                            DG1.Item(4, Row).Value = TextValue
                        End If
                        DG1.Item(5, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                        DG1.Item(6, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                        If Val(DG1.Item(7, Row).Value) = 0 Then DG1.Item(7, Row).Value = 1
                        DG1.Item(8, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                        DG1.Item(9, Row).Value = Math.Round(Val(DG1.Item(7, Row).Value) * Val(DG1.Item(8, Row).Value), Users_Digits)
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then DG1.Item(11, Row).Value = Users_ACC_T_VAT Else DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                        If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(5, Row).Value, DG1.Item(6, Row).Value, "", Pay.Text)
                    End If
                    DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                    DG1.Item(20, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                Else
                    DS.Clear()
                    Call Activation_FrmAL6("", "", DG1.Item(1, Row).Value, Row)
                End If
                DS.Clear()
            ElseIf Col = 5 And TextValue <> "" And DG1.Item(2, Row).Value = "" And Users_Check(11) = True Then
                Call Read_To_DataSet("SELECT * FROM [Stock_G] Where [Serial] like '%" & Replace(TextValue, "'", "''") & "%'", "Stock_G", DS)
                If DS.Tables.Contains("Stock_G") AndAlso DS.Tables("Stock_G").Rows.Count = 1 Then
                    If DG1.Item(0, Row).Value = "" Then DG1.Item(0, Row).Value = Users_Stock
                    DG1.Item(1, Row).Value = DS.Tables("Stock_G").Rows(0).Item("SGroup").ToString
                    DG1.Item(2, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Code").ToString
                    DG1.Item(3, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Name").ToString
                    DG1.Item(4, Row).Value = DS.Tables("Stock_G").Rows(0).Item("BarCode").ToString
                    DG1.Item(6, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Mensure").ToString
                    DG1.Item(7, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Color").ToString
                    If Val(DG1.Item(8, Row).Value) = 0 Then DG1.Item(8, Row).Value = 1
                    DG1.Item(9, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Type").ToString
                    DG1.Item(15, Row).Value = DS.Tables("Stock_G").Rows(0).Item("Note").ToString
                    ' CDate parses the stored dates, which are rewritten as dd/MM/yyyy, the format
                    ' PSetCellValue uses. An empty date makes CDate fail, and under On Error
                    ' Resume Next that column is skipped.
                    DG1.Item(16, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date1").ToString), "dd/MM/yyyy")
                    DG1.Item(17, Row).Value = Format(CDate(DS.Tables("Stock_G").Rows(0).Item("Date2").ToString), "dd/MM/yyyy")
                    ' Stock_A is read here without SSP(1). NH, VAT, NameE and column 20 are filled
                    ' only if the item exists there, while price and balance are computed either
                    ' way.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(DG1.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                        DG1.Item(10, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NH").ToString
                        If Users_ACC_T_VAT <> 0 Then DG1.Item(11, Row).Value = Users_ACC_T_VAT Else DG1.Item(11, Row).Value = DS.Tables("Stock_A").Rows(0).Item("VAT").ToString
                        DG1.Item(19, Row).Value = DS.Tables("Stock_A").Rows(0).Item("NameE").ToString
                        DG1.Item(20, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                    End If
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode.Text, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay.Text)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 9 And TextValue <> "" And DG1.Item(2, Row).Value <> "" And Users_Check(11) = True Then
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(DG1.Item(2, Row).Value), "'", "''") & "'", "Stock_A", DS)
                If DS.Tables.Contains("Stock_A") AndAlso DS.Tables("Stock_A").Rows.Count > 0 Then
                    If TextValue = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString _
                    Or TextValue = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then DG1.Item(9, Row).Value = TextValue _
                    Else If DS.Tables("Stock_A").Rows(0).Item("DefType").ToString = True Then DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Else DG1.Item(9, Row).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString
                    DG1.Item(12, Row).Value = Get_UPrice(DG1.Item(2, Row).Value, SCode.Text, DG1.Item(9, Row).Value, TSale.Text, Val(SolM.Text), SMoney.Text, True)
                    If Users_CheckL(16) = True Then DG1.Item(18, Row).Value = Read_Balance(DG1.Item(2, Row).Value, DG1.Item(0, Row).Value, DG1.Item(6, Row).Value, DG1.Item(7, Row).Value, DG1.Item(9, Row).Value, Pay.Text)
                    DG1.Item(20, Row).Value = Read_KG(DS, 0, DG1.Item(9, Row).Value)
                    Sum_Qty(Col, Row)
                End If
                DS.Clear()
            ElseIf Col = 15 And TextValue <> "" And TextValue.IndexOf("*") <> -1 And Val(DG1.Item(8, Row).Value) = 0 And Users_Check(11) = True Then
                DG1.Item(Col, Row).Value = TextValue
                ' Val reads only the leading number, so "2.5*4" gives 2.5 and the text after "*"
                ' gives 4. The quantity becomes 10, rounded to Users_Digits places.
                DG1.Item(8, Row).Value = Math.Round(Val(TextValue) * Val(TextValue.Remove(0, TextValue.IndexOf("*") + 1)), Users_Digits)
            Else
                ' Anything not handled above, including empty text and columns whose branches need
                ' a code, is stored exactly as typed.
                DG1.Item(Col, Row).Value = TextValue
            End If
        End If
        '==========================
        DG1 = Nothing
    End Sub
End Class
