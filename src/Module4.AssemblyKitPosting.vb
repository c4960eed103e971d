Partial Module Module4
    ''' <summary>
    ''' Doubles every single quote so the text can sit inside a quoted SQL literal; Nothing becomes
    ''' an empty string, so callers can pass raw field values without a null check.
    ''' </summary>
    Private Function Sql_Str(ByVal Value As String) As String
        If Value Is Nothing Then Return ""
        Return Value.Replace("'", "''")
    End Function
#Region " CLASS  Screen   "
    ''' <summary>
    ''' TTotal is ByRef. The component branch resets it and sums the component line totals into it,
    ''' while the other two branches only read it as the money value of the line. NumRec is the
    ''' document number, Stock the store, BPay and Money the payment and currency keys, SolM the
    ''' document's exchange rate, and Qty the quantity posted.
    ''' </summary>
    Public Sub Add_Gather_Items(ByVal NumRec As Integer, ByVal Send As Boolean, ByVal NumCode As Integer, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal Gather As Boolean, ByRef TTotal As Double, ByVal Ok As Boolean, ByVal Money As String, ByVal SolM As Double, ByVal SDate As Date, ByVal BPay As String)
        ' Any runtime error is passed to the caller, so no later step runs after a failed one.
        On Error GoTo 0
        Dim T_Name As String
        Dim Total As Double
        Dim QtyA As Double
        Dim Price As Double
        Dim SolI As Integer
        ' Component branch: the parent item named by NumCode is not itself posted; each of its
        ' Stock_C rows is.
        If Not Gather And Ok Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            ' The NumCode <> 0 condition drops Stock_C rows that point at no component item.
            Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumCode & " And [NumCode] <> 0", "Stock_C", DS)
            ' The parent's name is taken before Stock_A is cleared, because each component line
            ' stores it in its Note column.
            T_Name = DS.Tables("Stock_A").Rows(0)("NameA").ToString
            ' Starting from zero makes TTotal, on return, the sum of the component totals written
            ' in this call only.
            TTotal = 0
            ' Clearing before each read, and again at the end of each pass, keeps Rows(0) pointing
            ' at the component just loaded rather than at an earlier row.
            DS.Tables("Stock_A").Clear()
            For SolI = 0 To DS.Tables("Stock_C").Rows.Count - 1
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & DS.Tables("Stock_C").Rows(SolI)("NumCode").ToString, "Stock_A", DS)
                ' A component whose item row is missing is skipped entirely: no Stock_G line, no
                ' counter change, and NumP is not advanced.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' Read_Stock_A and Open_Stock_B must run first, since the adjustments below
                    ' add to the values they load and UpDate_Stock_A_B saves the results.
                    Read_Stock_A()
                    ' MSolM starts as the document rate. It is replaced only when the item's
                    ' currency differs, after Add_Money_To_Stock_D runs for this document, and
                    ' only if a Stock_D row for the item's currency and this document is found.
                    MSolM = SolM
                    Open_Stock_B(DS.Tables("Stock_A").Rows(0)("Number").ToString, DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, DS.Tables("Stock_C").Rows(SolI)("Mensure").ToString, DS.Tables("Stock_C").Rows(SolI)("Color").ToString)
                    If DS.Tables("Stock_A").Rows(0)("Money").ToString <> Money Then
                        Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0)("Money").ToString, True)
                        Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Sql_Str(DS.Tables("Stock_A").Rows(0)("Money").ToString) & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                        If DS.Tables("Stock_D").Rows.Count > 0 Then
                            MSolM = DS.Tables("Stock_D").Rows(0)("SolM").ToString
                        End If
                        DS.Tables("Stock_D").Clear()
                    End If
                    ' Turns the two rates into one conversion factor, rounded to 5 places;
                    ' Users_Check(33) picks the direction. With SolM 2 and an item rate of 4, the
                    ' factor is 0.5 when the check is true and 2 when it is false. With the same
                    ' currency, both rates are SolM and the factor is 1.
                    If Users_Check(33) Then
                        MSolM = Math.Round(SolM / MSolM, 5)
                    Else
                        MSolM = Math.Round(MSolM / SolM, 5)
                    End If
                    t_NumInv = NumRec
                    Price = Get_Price(DS.Tables("Stock_A").Rows(0)("Code").ToString, DS.Tables("Stock_C").Rows(SolI)("Type").ToString, DS.Tables("Stock_C").Rows(SolI)("TPrice").ToString, SolM, Money, False)
                    ' The component quantity is its per-kit quantity times the kit quantity, and
                    ' Val gives 0 for non-numeric text. For example, 2 per kit × 3 kits = 6; at a
                    ' price of 1.5 the line total is 9, which is also added to TTotal.
                    QtyA = Math.Round(Val(DS.Tables("Stock_C").Rows(SolI)("Qty").ToString) * Qty, Users_Digits)
                    Total = Math.Round(Price * QtyA, Users_Digits)
                    TTotal = Math.Round(TTotal + Total, Users_Digits)
                    ' The value list must follow the column order. NumP is the line number, the
                    ' parent name goes into Note, both dates are today, TypeE is 'X', discount and
                    ' VAT are zero, and Gather is stored as false.
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                NumRec & ", " & NumP & ", '" & Sql_Str(Stock) & "', '" & Sql_Str(DS.Tables("Stock_A").Rows(0)("SGroup").ToString) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Sql_Str(DS.Tables("Stock_A").Rows(0)("Code").ToString) & "', '" & Sql_Str(DS.Tables("Stock_A").Rows(0)("NameA").ToString) & "', '', '', '" & Sql_Str(T_Name) & "', '" & Sql_Str(DS.Tables("Stock_C").Rows(SolI)("Mensure").ToString) & "', '" & Sql_Str(DS.Tables("Stock_C").Rows(SolI)("Color").ToString) & "', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '" & Sql_Str(DS.Tables("Stock_C").Rows(SolI)("Type").ToString) & "', 'X', 0, 0, " & QtyA & ", " & Price & ", " & Total & ", 0, 0, " & Change_To_String(False))
                    ' Send decides whether the posted counters (NumOut, Rased2, NumNow) change;
                    ' the U-prefixed counters below change whether or not Send is set.
                    If Send Then
                        ' The value is converted to the item's currency with the factor, so a
                        ' total of 9 at a factor of 0.5 adds 4.5.
                        Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + Total * MSolM, Users_Digits)
                        Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + Total * MSolM, Users_Digits)
                        ' The quantity counts against the first or second unit, whichever unit
                        ' type equals the component's type; if neither matches, no out counter
                        ' moves.
                        If DS.Tables("Stock_A").Rows(0)("Type1").ToString = DS.Tables("Stock_C").Rows(SolI)("Type").ToString Then
                            Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + QtyA, Users_Digits)
                            Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + QtyA, Users_Digits)
                        ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = DS.Tables("Stock_C").Rows(SolI)("Type").ToString Then
                            Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + QtyA, Users_Digits)
                            Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + QtyA, Users_Digits)
                        End If
                        ' Balance on hand = received + opening − issued. For example, 10 + 2 − 6 =
                        ' 6. It is recomputed for both units even when only one changed.
                        Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                        Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                        Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                        Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
                    End If
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = DS.Tables("Stock_C").Rows(SolI)("Type").ToString Then
                        Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + QtyA, Users_Digits)
                        Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + QtyA, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = DS.Tables("Stock_C").Rows(SolI)("Type").ToString Then
                        Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + QtyA, Users_Digits)
                        Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + QtyA, Users_Digits)
                    End If
                    Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
                    Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
                    Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
                    Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
                    ' Saves the adjusted counters for both the item record and the record keyed by
                    ' store, payment, measure and colour.
                    UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, DS.Tables("Stock_C").Rows(SolI)("Mensure").ToString, DS.Tables("Stock_C").Rows(SolI)("Color").ToString)
                    ' NumP counts only lines actually written, so the Stock_G line numbers stay
                    ' consecutive.
                    NumP += 1
                End If
                DS.Tables("Stock_A").Clear()
                ' Stock_B may not exist in DS, so it is cleared only when present.
                If DS.Tables.Contains("Stock_B") Then DS.Tables("Stock_B").Clear()
            Next
        ElseIf Not Gather And Not Ok Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Read_Stock_A()
                MSolM = SolM
                Open_Stock_B(NumCode, DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, Mensure, SColor)
                If DS.Tables("Stock_A").Rows(0)("Money").ToString <> Money Then
                    Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0)("Money").ToString, True)
                    Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Sql_Str(DS.Tables("Stock_A").Rows(0)("Money").ToString) & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                    If DS.Tables("Stock_D").Rows.Count > 0 Then
                        MSolM = DS.Tables("Stock_D").Rows(0)("SolM").ToString.ToString
                    End If
                    DS.Tables("Stock_D").Clear()
                End If
                If Users_Check(33) Then
                    MSolM = Math.Round(SolM / MSolM, 5)
                Else
                    MSolM = Math.Round(MSolM / SolM, 5)
                End If
                If Send Then
                    ' The whole TTotal is added as the line value; unlike the quantity, it is not
                    ' multiplied by Qty here.
                    Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + TTotal * MSolM, Users_Digits)
                    Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + TTotal * MSolM, Users_Digits)
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + Qty, Users_Digits)
                        Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + Qty, Users_Digits)
                        Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + Qty, Users_Digits)
                    End If
                    Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                    Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                    Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                    Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
                End If
                If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                    Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + Qty, Users_Digits)
                    Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + Qty, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                    Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + Qty, Users_Digits)
                    Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + Qty, Users_Digits)
                End If
                Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
                Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
                Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
                Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
                UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, Mensure, SColor)
            End If
            DS.Tables("Stock_A").Clear()
            If DS.Tables.Contains("Stock_B") Then DS.Tables("Stock_B").Clear()
        ElseIf Gather Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Read_Stock_A()
                MSolM = SolM
                Open_Stock_B(DS.Tables("Stock_A").Rows(0)("Number").ToString, DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, Mensure, SColor)
                If DS.Tables("Stock_A").Rows(0)("Money").ToString <> Money Then
                    Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0)("Money").ToString, True)
                    Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Sql_Str(DS.Tables("Stock_A").Rows(0)("Money").ToString) & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                    If DS.Tables("Stock_D").Rows.Count > 0 Then
                        MSolM = DS.Tables("Stock_D").Rows(0)("SolM").ToString.ToString
                    End If
                    DS.Tables("Stock_D").Clear()
                End If
                If Users_Check(33) Then
                    MSolM = Math.Round(SolM / MSolM, 5)
                Else
                    MSolM = Math.Round(MSolM / SolM, 5)
                End If
                ' JTotal is TTotal converted to the item's currency. TQty_A is first the value of
                ' the whole receipt, TTotal × Qty: with TTotal 9, Qty 4 and a factor of 1, Rased1
                ' grows by 36.
                Dim JTotal As Double = Math.Round(TTotal * MSolM, Users_Digits)
                Dim TQty_A As Double = Math.Round(TTotal * Qty, Users_Digits)
                If Send Then
                    Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + TQty_A * MSolM, Users_Digits)
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + TQty_A * MSolM, Users_Digits)
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, Users_Digits)
                        Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                        ' A zero unit value leaves all price figures as they were. Otherwise Pur01
                        ' and Pur02 take the latest value, Pur03 keeps the highest, and Pur05
                        ' keeps the lowest, with 0 treated as not yet set.
                        If JTotal <> 0 Then
                            Pur01 = JTotal
                            Pur02 = JTotal
                            If Pur03 <= JTotal Then
                                Pur03 = JTotal
                            End If
                            ' TQty_A is reused as the total quantity in first units, with
                            ' second-unit quantities divided by NumType. For example, 5 + 1 +
                            ' 24/12 + 0/12 = 8, and a Rased1 of 80 then gives an average Pur04 of
                            ' 10.
                            TQty_A = Math.Round(Stock_A_NumIn1 + Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString) + Val(DS.Tables("Stock_A").Rows(0)("NumIn2").ToString) / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString) + Val(DS.Tables("Stock_A").Rows(0)("FNum2").ToString) / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            ' When the total quantity is zero, the average is set to 0 instead of
                            ' being divided.
                            If TQty_A <> 0 Then
                                Pur04 = Math.Round(Stock_A_Rased1 / TQty_A, Users_Digits)
                            Else
                                Pur04 = 0
                            End If
                            If (Pur05 >= JTotal Or Pur05 = 0) Then
                                Pur05 = JTotal
                            End If
                            ' Pur11–Pur15 are the same five prices per second unit, found by
                            ' dividing by NumType; for example, 24 / 12 = 2.
                            Pur11 = Math.Round(Pur01 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            Pur12 = Math.Round(Pur02 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            Pur13 = Math.Round(Pur03 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            Pur14 = Math.Round(Pur04 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            Pur15 = Math.Round(Pur05 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                        End If
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + Qty, Users_Digits)
                        Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Qty, Users_Digits)
                        If JTotal <> 0 Then
                            Pur11 = JTotal
                            Pur12 = JTotal
                            If Pur13 <= JTotal Then
                                Pur13 = JTotal
                            End If
                            TQty_A = Math.Round(Stock_A_NumIn2 + Val(DS.Tables("Stock_A").Rows(0)("FNum2").ToString) + Val(DS.Tables("Stock_A").Rows(0)("NumIn1").ToString) * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString) + Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString) * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            If TQty_A <> 0 Then
                                Pur14 = Math.Round(Stock_A_Rased1 / TQty_A, Users_Digits)
                            Else
                                Pur14 = 0
                            End If
                            If (Pur15 >= JTotal Or Pur15 = 0) Then
                                Pur15 = JTotal
                            End If
                            Pur01 = Math.Round(Pur11 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            Pur02 = Math.Round(Pur12 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            Pur03 = Math.Round(Pur13 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            Pur04 = Math.Round(Pur14 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            Pur05 = Math.Round(Pur15 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                        End If
                    End If
                    Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                    Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                    Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                    Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
                End If
                ' The U-prefixed received counters move for the matching unit whether or not Send
                ' is set, and their balances are recomputed the same way as the posted ones.
                If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                    Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, Users_Digits)
                    Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                    Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + Qty, Users_Digits)
                    Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Qty, Users_Digits)
                End If
                Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
                Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
                Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
                Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
                UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, Mensure, SColor)
            End If
        End If
        ' Emptying every table in the shared DataSet means the next call starts without leftover
        ' Stock_A, Stock_B, Stock_C or Stock_D rows.
        DS.Clear()
    End Sub
#End Region
End Module
