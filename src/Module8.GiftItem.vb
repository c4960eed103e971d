Partial Module Module8

    ''' <summary>
    ''' Adds, updates or removes a gift row directly under the grid's current row. The decision uses
    ''' the current item's gift settings in Stock_A and, when the customer's ACC_A Gift flag is set,
    ''' what this customer bought on other invoices. DG is edited in place, and DS is shared with
    ''' the module.
    ''' </summary>
    Public Sub Add_Free_Item11(ByVal NumRec As Integer, ByRef DG As DataGridView, ByVal SCode As String)
        ' A failing statement is skipped and the next one runs, so a missing row or a bad cell
        ' value does not stop the method. Later steps then work with whatever values were left.
        On Error Resume Next

        Dim Update_Gift As Boolean
        Dim CurRow As Integer
        Dim Sgn As String
        Dim Neg_Sgn As String
        Dim UPrice As Double
        Dim IncNumType As Double
        Dim Ins As Boolean

        Dim Qty1_B, Qty2_B As Double
        Dim NumG As Integer
        Dim NumT As Double
        Dim G_Qty As Double
        Dim G_Type1, G_Type2 As String
        Dim ItemCode As String

        With DG
            CurRow = .CurrentRow.Index
            Ins = True
            ' SCode is escaped once here, and every query below embeds it as it stands.
            SCode = Replace(SCode, "'", "''")
            ' Column 2 of a row holds the item code, and it is also how an existing gift row below
            ' is recognised.
            ItemCode = Replace(Convert.ToString(.Item(2, CurRow).Value), "'", "''")

            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & ItemCode & "'", "Stock_A", DS)
            G_Type1 = DS.Tables("Stock_A").Rows(0).Item("TypeG1").ToString
            G_Type2 = DS.Tables("Stock_A").Rows(0).Item("TypeG2").ToString
            ' Val turns an empty or non-numeric field into 0. A zero NumG or Gift skips the whole
            ' gift step below.
            NumG = Val(DS.Tables("Stock_A").Rows(0).Item("NumG").ToString)
            NumT = Val(DS.Tables("Stock_A").Rows(0).Item("NumT").ToString)
            G_Qty = Val(DS.Tables("Stock_A").Rows(0).Item("Gift").ToString)

            ' Sgn matches the sales-type invoice names in NoInv and Neg_Sgn matches their returns.
            ' These are the same names the posting code sorts into its Out and return cases.
            Sgn = "(NoInv = 'مبيعات' Or NoInv = 'مبيعات نقدية' Or NoInv = 'إخراج' Or NoInv = 'نقاط البيع')"
            Neg_Sgn = "(NoInv = 'مر.مبيعات' Or NoInv = 'مر.مبيعات نقدية' Or NoInv = 'مر.إخراج')"
            ' The count tested against the threshold comes from one of two columns. When the
            ' gift's TypeG2 equals the item's Type1, it is read from column 9 into UPrice,
            ' otherwise from column 7 into IncNumType. The other variable is set to 0, and later
            ' steps choose their branch by which one is nonzero. UPrice holds a count here, not a
            ' price.
            If G_Type2 = DS.Tables("Stock_A").Rows(0).Item("Type1").ToString Then
                UPrice = Val(.Item(9, CurRow).Value)
                IncNumType = 0
            Else
                IncNumType = Val(.Item(7, CurRow).Value)
                UPrice = 0
            End If
            ' Emptied so that the next read leaves the gift item as Rows(0), which is what every
            ' later Stock_A reference in this method means.
            DS.Tables("Stock_A").Clear()

            If NumG <> 0 And G_Qty <> 0 Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumG, "Stock_A", DS)
                ' The method leaves early here, so DS is cleared first, because the final DS.Clear
                ' is not reached.
                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    DS.Clear()
                    Exit Sub
                End If
                ' If the row below already holds the gift item, it is reused instead of a new row
                ' being inserted, and it is removed if no gift is due.
                If .Item(2, CurRow + 1).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString Then
                    Ins = False
                End If
                ' The customer's Gift flag only decides whether other invoices are counted. The
                ' threshold step below runs either way, with Qty1_B and Qty2_B left at 0 when the
                ' flag is off.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SCode & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    Update_Gift = CBool(DS.Tables("ACC_A").Rows(0).Item("Gift").ToString)
                Else
                    Update_Gift = False
                End If
                If Update_Gift Then
                    Update_Gift = False
                    Qty1_B = 0
                    Qty2_B = 0
                    ' Qty1_B or Qty2_B becomes the gift quantity this customer already received on
                    ' other sales invoices, meaning lines of the gift item with UPrice 0. Number
                    ' <> NumRec leaves out this invoice, whose count comes from the grid.
                    If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = G_Type1 Then
                        Read_To_DataSet("Select Sum([Qty]) AS Exp1 FROM " & _
                                                         "Stock_F_G Where [Code] = '" & SCode & "'" & _
                                                         " And [G_Code] = '" & DS.Tables("Stock_A").Rows(0).Item("Code").ToString & "'" & _
                                                         " And " & Sgn & " And [UPrice] = 0 And [Number] <> " & NumRec _
                                                         , "Stock_F_G", DS)
                        If DS.Tables("Stock_F_G").Rows.Count > 0 Then
                            Qty1_B = Val(DS.Tables("Stock_F_G").Rows(0).Item("Exp1").ToString)
                        End If
                        DS.Tables("Stock_F_G").Clear()
                    Else
                        ' Serial is summed with a cast suited to each database: a float cast for
                        ' SQL Server, Val for Access, and a DECIMAL with Users_Digits places for
                        ' MySQL.
                        If DatabaseType = DBType.SqlServer Then
                            Read_To_DataSet("Select Sum(CAST([Serial] AS float)) AS Exp1 FROM [Stock_F_G] Where [Code] = '" & SCode & "'" & _
                                                             " And [G_Code] = '" & DS.Tables("Stock_A").Rows(0).Item("Code").ToString & "'" & _
                                                             " And " & Sgn & " And [UPrice] = 0 And [Number] <> " & NumRec _
                                                             , "Stock_F_G", DS)
                        ElseIf DatabaseType = DBType.Access Then
                            Read_To_DataSet("Select Sum(Val([Serial])) AS Exp1 FROM Stock_F_G Where [Code] = '" & SCode & "'" & _
                                                           " And [G_Code] = '" & DS.Tables("Stock_A").Rows(0).Item("Code").ToString & "'" & _
                                                           " And " & Sgn & " And [UPrice] = 0 And [Number] <> " & NumRec _
                                                           , "Stock_F_G", DS)
                        ElseIf DatabaseType = DBType.MySQL Then
                            Read_To_DataSet("Select Sum(CAST(Serial AS DECIMAL(12, " & Users_Digits & "))) AS Exp1 FROM Stock_F_G Where Code = '" & SCode & "'" & _
                                                              " And G_Code = '" & DS.Tables("Stock_A").Rows(0).Item("Code").ToString & "'" & _
                                                              " And " & Sgn & " And UPrice = 0 And Number <> " & NumRec _
                                                              , "Stock_F_G", DS)
                        End If
                        ' With no matching rows, Sum yields one row whose value is null. Its
                        ' ToString is empty, and Val then gives 0.
                        If DS.Tables("Stock_F_G").Rows.Count > 0 Then
                            Qty2_B = Val(DS.Tables("Stock_F_G").Rows(0).Item("Exp1").ToString)
                        End If
                        DS.Tables("Stock_F_G").Clear()
                    End If
                    ' The customer's paid purchases of this item on other invoices are added to
                    ' the grid count and their returns are subtracted, so the threshold applies to
                    ' the running total. With a grid count of 4, other sales of 30 and returns of
                    ' 5, the count becomes 29.
                    If UPrice <> 0 Then
                        Read_To_DataSet("Select Sum([Qty]) AS Exp1 FROM Stock_F_G Where [Code] = '" & SCode & "'" & _
                                              " And [G_Code] = '" & ItemCode & "'" & _
                                              " And " & Sgn & " And [UPrice] <> 0 And [Number] <> " & NumRec _
                                              , "Stock_F_G", DS)
                        If DS.Tables("Stock_F_G").Rows.Count > 0 Then
                            UPrice = UPrice + Val(DS.Tables("Stock_F_G").Rows(0).Item("Exp1").ToString)
                        End If
                        DS.Tables("Stock_F_G").Clear()
                        Read_To_DataSet("Select Sum([Qty]) AS Exp1 FROM Stock_F_G Where [Code] = '" & SCode & "'" & _
                               " And [G_Code] = '" & ItemCode & "'" & _
                               " And " & Neg_Sgn & " And [UPrice] <> 0 And [Number] <> " & NumRec _
                               , "Stock_F_G", DS)
                        If DS.Tables("Stock_F_G").Rows.Count > 0 Then
                            UPrice = UPrice - Val(DS.Tables("Stock_F_G").Rows(0).Item("Exp1").ToString)
                        End If
                        DS.Tables("Stock_F_G").Clear()
                    Else
                        ' The same totals as above, but summed from Serial for the column-7 count.
                        If IncNumType <> 0 Then
                            If DatabaseType = DBType.SqlServer Then
                                Read_To_DataSet("Select Sum(CAST([Serial] AS float)) AS Exp1 FROM Stock_F_G Where [Code] = '" & SCode & "'" & _
                               " And [G_Code] = '" & ItemCode & "'" & _
                               " And " & Sgn & " And [UPrice] <> 0 And [Number] <> " & NumRec _
                               , "Stock_F_G", DS)
                            ElseIf DatabaseType = DBType.Access Then
                                Read_To_DataSet("Select Sum(Val([Serial])) AS Exp1 FROM Stock_F_G Where [Code] = '" & SCode & "'" & _
                             " And [G_Code] = '" & ItemCode & "'" & _
                             " And " & Sgn & " And [UPrice] <> 0 And [Number] <> " & NumRec _
                             , "Stock_F_G", DS)
                            ElseIf DatabaseType = DBType.MySQL Then
                                Read_To_DataSet("Select Sum(CAST(Serial AS DECIMAL(12, " & Users_Digits & "))) AS Exp1 FROM Stock_F_G Where Code = '" & SCode & "'" & _
                             " And G_Code = '" & ItemCode & "'" & _
                             " And " & Sgn & " And UPrice <> 0 And Number <> " & NumRec _
                             , "Stock_F_G", DS)
                            End If
                            If DS.Tables("Stock_F_G").Rows.Count > 0 Then
                                IncNumType = IncNumType + Val(DS.Tables("Stock_F_G").Rows(0).Item("Exp1").ToString)
                            End If
                            DS.Tables("Stock_F_G").Clear()
                            If DatabaseType = DBType.SqlServer Then
                                Read_To_DataSet("Select Sum(CAST([Serial] AS float)) AS Exp1 FROM Stock_F_G Where [Code] = '" & SCode & "'" & _
                             " And [G_Code] = '" & ItemCode & "'" & _
                              " And " & Neg_Sgn & " And [UPrice] <> 0 And [Number] <> " & NumRec _
                             , "Stock_F_G", DS)
                            ElseIf DatabaseType = DBType.Access Then
                                Read_To_DataSet("Select Sum(Val([Serial])) AS Exp1 FROM Stock_F_G Where [Code] = '" & SCode & "'" & _
                           " And [G_Code] = '" & ItemCode & "'" & _
                            " And " & Neg_Sgn & " And [UPrice] <> 0 And [Number] <> " & NumRec _
                           , "Stock_F_G", DS)
                            ElseIf DatabaseType = DBType.MySQL Then
                                Read_To_DataSet("Select Sum(CAST(Serial AS DECIMAL(12, " & Users_Digits & "))) AS Exp1 FROM Stock_F_G Where Code = '" & SCode & "'" & _
                                " And G_Code = '" & ItemCode & "'" & _
                                 " And " & Neg_Sgn & " And UPrice <> 0 And Number <> " & NumRec _
                                , "Stock_F_G", DS)
                            End If
                            If DS.Tables("Stock_F_G").Rows.Count > 0 Then
                                IncNumType = IncNumType - Val(DS.Tables("Stock_F_G").Rows(0).Item("Exp1").ToString)
                            End If
                            DS.Tables("Stock_F_G").Clear()
                        End If
                    End If
                End If
                If UPrice <> 0 Then
                    ' A count below NumT gives no gift. Otherwise the gift due is the number of
                    ' whole thresholds reached, times G_Qty, less what was already given. With a
                    ' count of 25, NumT 10, Gift 2 and 1 already given, the floor is 2, and 2 × 2
                    ' − 1 gives 3. Update_Gift becomes True only for a positive result.
                    If UPrice >= NumT Then
                        UPrice = Math.Floor(UPrice / NumT)
                        Update_Gift = False
                        ' When the gift item's Type1 equals TypeG1, the gift is held in UPrice and
                        ' written to column 9. Otherwise it is held in IncNumType and written to
                        ' column 7.
                        If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = G_Type1 Then
                            UPrice = Math.Round(UPrice * G_Qty - Qty1_B, Users_Digits)
                            If UPrice > 0 Then
                                Update_Gift = True
                            End If
                        Else
                            IncNumType = Math.Round(UPrice * G_Qty - Qty2_B, Users_Digits)
                            If IncNumType > 0 Then
                                Update_Gift = True
                            End If
                        End If

                    End If
                Else
                    If IncNumType <> 0 Then
                        If IncNumType >= NumT Then
                            IncNumType = Math.Floor(IncNumType / NumT)
                            Update_Gift = False
                            If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = G_Type1 Then
                                UPrice = Math.Round(IncNumType * G_Qty - Qty1_B, Users_Digits)
                                ' IncNumType is zeroed so that column 7 of the gift row gets 0
                                ' when the gift goes to column 9.
                                IncNumType = 0
                                If UPrice > 0 Then
                                    Update_Gift = True
                                End If
                            Else
                                IncNumType = Math.Round(IncNumType * G_Qty - Qty2_B, Users_Digits)
                                If IncNumType > 0 Then
                                    Update_Gift = True
                                End If
                            End If
                        End If
                    End If
                End If
                If Update_Gift Then
                    If Ins Then
                        ' Ins is False when the row below already is the gift row, which is then
                        ' overwritten in place.
                        .Rows.Insert(CurRow + 1)
                    End If

                    ' Column 0 is copied from the current row, so the gift row shares its value.
                    .Item(0, CurRow + 1).Value = .Item(0, CurRow).Value

                    .Item(1, CurRow + 1).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, CurRow + 1).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, CurRow + 1).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    .Item(8, CurRow + 1).Value = DS.Tables("Stock_A").Rows(0).Item("NumType").ToString
                    .Item(5, CurRow + 1).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(6, CurRow + 1).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString

                    If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = G_Type1 Then
                        .Item(7, CurRow + 1).Value = IncNumType
                        .Item(9, CurRow + 1).Value = UPrice
                        .Item(4, CurRow + 1).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                    Else
                        .Item(7, CurRow + 1).Value = Math.Round(IncNumType, Users_Digits)
                        .Item(4, CurRow + 1).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                        ' In this case column 9 gets the gift count times the gift item's NumType,
                        ' which was written to column 8 above. A count of 3 with a NumType of 12
                        ' gives 36.
                        .Item(9, CurRow + 1).Value = Math.Round(IncNumType * Val(.Item(8, CurRow + 1).Value), Users_Digits)
                    End If
                    ' Focus returns to the buyer's row in the same column, so editing continues
                    ' there and not on the gift row.
                    .CurrentCell = .Rows(CurRow).Cells(.CurrentCell.ColumnIndex)

                Else
                    ' No gift is due, so an existing gift row below is removed. When there is
                    ' none, nothing changes.
                    If Not Ins Then
                        .Rows.RemoveAt(CurRow + 1)
                        .CurrentCell = .Rows(CurRow).Cells(.CurrentCell.ColumnIndex)
                    End If
                End If
            End If
            ' DS is shared by the module, so all tables are emptied for the next caller.
            DS.Clear()
        End With
    End Sub

End Module
