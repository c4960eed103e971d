' Applies one invoice line to an item's stock figures held in shared module variables, then writes
' them back through UpDate_Stock_A_B. Both routines load the item's Stock_A row into the shared
' DS, call Read_Stock_A and Open_Stock_B, and derive a rate MSolM between the invoice currency and
' the item's currency. When the two currencies differ, that rate comes from a Stock_D row for the
' same invoice. Remove_Items_Gather11 moves counters by invoice kind, while Add_Balance_Items11
' adds to them by CodeInv and refreshes the Pur prices. Each recomputes the NumNow balances as In
' plus FNum minus Out before saving, and clears DS at the end.
Imports SALES.MdlConnection

Partial Module Module8
    ''' <summary>
    ''' Adjusts the shared Stock_A and Stock_B counters of item BCode for one line of invoice kind
    ''' NoInv and saves them; if no Stock_A row has that code, nothing changes. The counters without
    ''' U, plus the Rased values, move only when Send is True, while the U counters move on every
    ''' call. NoInv values outside the two Case lists change no counter, but the balances are still
    ''' recomputed and saved.
    ''' </summary>
    Public Sub Remove_Items_Gather11(ByVal NoInv As String, ByVal Money As String, ByVal SolM As Double, ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal Serial As Double, ByVal Qty As Double, ByVal Total As Double, ByVal Gather As Boolean, ByVal NumInv As Integer, ByVal BPay As String)
        ' Any error jumps to Remove_Items_Fail, which clears DS and raises the same error to the
        ' caller.
        On Error GoTo Remove_Items_Fail
        ' Single quotes in the code are doubled so the value stays inside the SQL string literal.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            ' MSolM starts as the invoice's own rate; if the currencies match or no Stock_D row is
            ' found, the division below yields 1 (e.g. 3.75 / 3.75).
            MSolM = SolM
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, Stock, Mensure, SColor)
#Region "تحويل عملة حركة المخزون للعملة الحالية"
            ' When the item's currency differs from the invoice's, the rate stored in Stock_D for
            ' this invoice and the item's currency replaces MSolM.
            If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                End If
                ' Emptying the Stock_D table keeps rows from this lookup out of the next one on
                ' the shared DS.
                DS.Tables("Stock_D").Clear()
            End If
            ' Users_Check(33) picks the direction of the ratio, rounded to 5 places: with SolM
            ' 3.75 and a Stock_D rate of 1, MSolM becomes 3.75 when it is True and 0.26667 when
            ' False.
            If Users_Check(33) = True Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If
#End Region
            ' Gather True moves the In counters and Rased1, False moves the Out counters and
            ' Rased2; the amounts use Total converted by MSolM, while Qty and Serial are applied
            ' as given.
            If Gather = True Then
                Select Case NoInv
                    Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                        If Send = True Then
                            ' Example: Total 100 with MSolM 0.26667 lowers both Rased1 values by
                            ' 26.667, then rounds to Users_Digits places.
                            Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - (Total * MSolM), Users_Digits)
                            Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Total * MSolM), Users_Digits)
                            Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                            Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                            Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - Serial, Users_Digits)
                            Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Serial, Users_Digits)
                        End If
                        Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                        Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                        Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - Serial, Users_Digits)
                        Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Serial, Users_Digits)
                    ' Return kinds apply the same amounts with the opposite sign to the sales
                    ' kinds above.
                    Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                        If Send = True Then
                            Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + (Total * MSolM), Users_Digits)
                            Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Total * MSolM), Users_Digits)
                            Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, Users_Digits)
                            Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                            Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + Serial, Users_Digits)
                            Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Serial, Users_Digits)
                        End If
                        Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, Users_Digits)
                        Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
                        Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + Serial, Users_Digits)
                        Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Serial, Users_Digits)
                End Select
            Else
                Select Case NoInv
                    Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                        If Send = True Then
                            Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - (Total * MSolM), Users_Digits)
                            Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - (Total * MSolM), Users_Digits)
                            Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - Qty, Users_Digits)
                            Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - Qty, Users_Digits)
                            Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - Serial, Users_Digits)
                            Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - Serial, Users_Digits)
                        End If
                        Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - Qty, Users_Digits)
                        Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - Qty, Users_Digits)
                        Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - Serial, Users_Digits)
                        Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - Serial, Users_Digits)
                    Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                        If Send = True Then
                            Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + (Total * MSolM), Users_Digits)
                            Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + (Total * MSolM), Users_Digits)
                            Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + Qty, Users_Digits)
                            Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + Qty, Users_Digits)
                            Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + Serial, Users_Digits)
                            Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + Serial, Users_Digits)
                        End If
                        Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + Qty, Users_Digits)
                        Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + Qty, Users_Digits)
                        Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + Serial, Users_Digits)
                        Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + Serial, Users_Digits)
                End Select
            End If
            ' The available balance for each record is NumIn + FNum - NumOut; e.g. In 10, FNum 5
            ' and Out 3 give 12.
            If Send = True Then
                Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            ' The U balances are recomputed on every call because their counters always move.
            Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
            Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
            ' Writes the adjusted shared values back for the item, store, measure and color key.
            UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
        End If
        ' Clearing every table in DS leaves the shared DataSet empty for the next caller.
        DS.Clear()
        Exit Sub
Remove_Items_Fail:
        DS.Clear()
        ' Re-raising after the clear passes the original error number, source and text up to the
        ' caller.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub
    ''' <summary>
    ''' Posts one line into the item's counters: CodeInv 0 adds to the Out counters and Rased2,
    ''' CodeInv 1 adds to the In counters and Rased1 and recalculates the Pur prices, and any other
    ''' value changes no counter. Send gates the non-U counters and the Pur update, as in
    ''' Remove_Items_Gather11. Afterwards PassGo reports whether the saved balance went negative
    ''' under the conditions below.
    ''' </summary>
    Public Sub Add_Balance_Items11(ByVal CodeInv As Byte, ByVal R As Double, ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal Serial As Double, ByVal SType As Double, ByVal Qty As Double, ByVal UPrice As Double, ByVal Total As Double, ByVal Money As String, ByVal SolM As Double, ByVal NumInv As Integer, ByVal SDate As Date, ByVal BPay As String)
        ' With Resume Next a statement that fails is skipped, later steps still run, and no error
        ' reaches the caller.
        On Error Resume Next
        Dim UPriceB As Double = 0
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            MSolM = SolM
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, Stock, Mensure, SColor)
#Region "تحويل عملة حركة المخزون للعملة الحالية"
            If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                ' Add_Money_To_Stock_D runs before the Stock_D lookup, which then searches for the
                ' item's currency under the same NumInv.
                Add_Money_To_Stock_D(Money, SDate, NumInv, DS.Tables("Stock_A").Rows(0).Item("Money").ToString, True)
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                End If
                DS.Tables("Stock_D").Clear()
            End If
            If Users_Check(33) = True Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If
#End Region
            ' UPriceB is the unit cost including R: (R + Total) / Qty, so R 10, Total 90 and Qty 5
            ' give 20; a zero Qty gives 0 instead of dividing.
            If Qty <> 0 Then
                UPriceB = (R + Total) / Qty
            Else
                UPriceB = 0
            End If
            ' R and UPriceB are converted with MSolM here, so the R added to Rased1 below is
            ' already converted, while Total is converted where it is used.
            R = Math.Round(R * MSolM, Users_Digits)
            UPriceB = Math.Round(UPriceB * MSolM, Users_Digits)
            If CodeInv = 0 Then
                If Send = True Then
                    Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + (Total * MSolM), Users_Digits)
                    Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + (Total * MSolM), Users_Digits)
                    Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + Qty, Users_Digits)
                    Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + Qty, Users_Digits)
                    Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + Serial, Users_Digits)
                    Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + Serial, Users_Digits)
                End If
                Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + Qty, Users_Digits)
                Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + Qty, Users_Digits)
                Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + Serial, Users_Digits)
                Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + Serial, Users_Digits)
            ElseIf CodeInv = 1 Then
                If Send = True Then
                    ' Rased1 grows by the converted Total plus the converted R, so the extra
                    ' amount R is folded into the stock value.
                    Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + (Total * MSolM) + R, Users_Digits)
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Total * MSolM) + R, Users_Digits)
                    Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, Users_Digits)
                    Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                    Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + Serial, Users_Digits)
                    Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Serial, Users_Digits)
                    ' The Pur prices are refreshed only for a nonzero unit price.
                    If UPrice <> 0 Then
                        ' Pur03 keeps the highest UPriceB seen and Pur05 below keeps the lowest,
                        ' treating 0 as unset; Pur02 takes the latest cost and Pur01 the converted
                        ' unit price.
                        If Pur03 <= UPriceB Then Pur03 = UPriceB
                        Pur02 = Math.Round(UPriceB, Users_Digits)
                        Pur01 = Math.Round(UPrice * MSolM, Users_Digits)
                        ' R is reused here for the quantity on hand, NumIn1 plus FNum1 read from
                        ' the Stock_A row, so Pur04 is the average cost Rased1 / quantity (e.g.
                        ' 500 / 25 = 20), or 0 when the quantity is 0.
                        R = Math.Round(Stock_A_NumIn1 + Val(DS.Tables("Stock_A").Rows(0).Item("FNum1").ToString), Users_Digits)
                        If R <> 0 Then
                            Pur04 = Math.Round(Stock_A_Rased1 / R, Users_Digits)
                        Else
                            Pur04 = 0
                        End If
                        If Pur05 >= UPriceB Or Pur05 = 0 Then Pur05 = UPriceB
                        ' Pur11 to Pur15 scale each of the five prices by SType.
                        Pur11 = Math.Round(Pur01 * SType, Users_Digits)
                        Pur12 = Math.Round(Pur02 * SType, Users_Digits)
                        Pur13 = Math.Round(Pur03 * SType, Users_Digits)
                        Pur14 = Math.Round(Pur04 * SType, Users_Digits)
                        Pur15 = Math.Round(Pur05 * SType, Users_Digits)
                    End If
                End If
                ' The U In counters move whether or not Send is set.
                Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, Users_Digits)
                Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
                Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + Serial, Users_Digits)
                Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Serial, Users_Digits)
            End If
            If Send = True Then
                Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
            Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
            UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
            ' PassGo is True only when a non-U NumNow balance is negative, NoPec on the Stock_A
            ' row matches the literal, and Users_Check(18) is True; otherwise it is False. The
            ' NumNow values are recomputed above only when Send is True.
            If (Stock_A_NumNow1 < 0 Or Stock_A_NumNow2 < 0) And DS.Tables("Stock_A").Rows(0).Item("NoPec").ToString = "مخزنية" And Users_Check(18) = True Then PassGo = True Else PassGo = False
        End If
        ' DS is cleared whether or not the item was found.
        DS.Clear()
    End Sub
End Module
