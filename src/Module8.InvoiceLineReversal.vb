' Takes one invoice line's quantity, serial count and converted value back out of an item's stock
' totals. The item is looked up by code, and Read_Stock_A and Open_Stock_B load its figures into
' shared module-level Stock_A_* and Stock_B_* fields. The routine then adjusts those fields and,
' last of all, writes them back with UpDate_Stock_A_B, so the load must come before any change and
' the write must come after. The work uses the shared DS dataset and MSolM, and DS is cleared at
' the end.
Partial Module Module8

    Public Sub Remove_Items_Balance11(ByVal NoInv As String, ByVal Money As String, ByVal SolM As Double, ByVal TTotal As Double, ByVal SolOther As Double, ByVal SolH As Double, ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal Serial As Double, ByVal Qty As Double, ByVal Total As Double, ByVal SolRet As Double, ByVal NumInv As Integer, ByVal BPay As String)

        ' A failing statement stops the routine and the error is passed to the caller, so no
        ' balance is changed with values a failed step never set.
        On Error GoTo 0
        Dim Added As Double = 0
        ' Single quotes in the code are doubled so the value stays one SQL string literal.
        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        ' If no item has this code, no total is touched and only DS is cleared.
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Call Read_Stock_A()
            ' MSolM starts equal to SolM, so when the item's currency matches Money the ratio
            ' below comes out as 1.
            MSolM = SolM : Call Open_Stock_B(DS.Tables("Stock_A").Rows(0)("Number").ToString, BCode, BPay, Stock, Mensure, SColor)
            ' The item's currency differs from the line's, so its rate is taken from the first
            ' Stock_D row with an empty CodeB, that currency and this invoice number; with no such
            ' row MSolM stays SolM.
            If DS.Tables("Stock_A").Rows(0)("Money").ToString <> Money Then
                Call Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0)("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0)("SolM").ToString
                ' Emptying Stock_D keeps its rows from being read by a later lookup on the shared
                ' dataset.
                DS.Tables("Stock_D").Clear()
            End If
            ' The setting chooses which way the ratio is taken. With SolM 2 and a Stock_D rate of
            ' 4, the ratio is 2/4 = 0.5 when the check passes and 4/2 = 2 when it doesn't.
            If Users_Check(33) Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If
            ' Added is the line's share of SolOther minus SolH, weighted by Total over TTotal. For
            ' example, Total 100, SolOther 30, SolH 10, TTotal 500 and MSolM 1 give 100*20/500 =
            ' 4. A zero TTotal gives 0 rather than a division by zero.
            If TTotal <> 0 Then Added = Math.Round(Total * (SolOther - SolH) / TTotal * MSolM, Users_Digits) Else Added = 0
            Select Case NoInv
                ' Inbound lines have their value, quantity and serial count subtracted from the In
                ' totals. The U* totals change whether or not Send is set, and the others only
                ' when it is.
                Case "مشتريات", "إدخال", "إدخال أمانات", "Purchases", "Products In", "Secretariats In"
                    If Send = True Then
                        Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - (Total * MSolM) - Added, Users_Digits)
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Total * MSolM) - Added, Users_Digits)
                        Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                        Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                        Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - Serial, Users_Digits)
                        Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Serial, Users_Digits)
                    End If
                    Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                    Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                    Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - Serial, Users_Digits)
                    Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Serial, Users_Digits)
                ' Outbound lines are taken back the same way from the Rased2 and NumOut totals.
                Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                    If Send = True Then
                        Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - (Total * MSolM) - Added, Users_Digits)
                        Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - (Total * MSolM) - Added, Users_Digits)
                        Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - Qty, Users_Digits)
                        Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - Qty, Users_Digits)
                        Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - Serial, Users_Digits)
                        Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - Serial, Users_Digits)
                    End If
                    Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - Qty, Users_Digits)
                    Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - Qty, Users_Digits)
                    Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - Serial, Users_Digits)
                    Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - Serial, Users_Digits)
                ' Returns run the other way: a returned purchase had lowered the In totals, so
                ' here they are raised by the same amounts, Added included.
                Case "مر.مشتريات", "Returned Purchases"
                    If Send = True Then
                        Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + (Total * MSolM) + Added, Users_Digits)
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Total * MSolM) + Added, Users_Digits)
                        Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, Users_Digits)
                        Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                        Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + Serial, Users_Digits)
                        Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Serial, Users_Digits)
                    End If
                    Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, Users_Digits)
                    Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
                    Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + Serial, Users_Digits)
                    Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Serial, Users_Digits)
                ' A returned sale or returned output adds back to the Out totals.
                Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                    If Send = True Then
                        Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + (Total * MSolM) + Added, Users_Digits)
                        Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + (Total * MSolM) + Added, Users_Digits)
                        Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + Qty, Users_Digits)
                        Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + Qty, Users_Digits)
                        Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + Serial, Users_Digits)
                        Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + Serial, Users_Digits)
                    End If
                    Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + Qty, Users_Digits)
                    Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + Qty, Users_Digits)
                    Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + Serial, Users_Digits)
                    Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + Serial, Users_Digits)
                ' Opening-inventory lines adjust the FNum totals, and Added is left out of the
                ' value.
                Case "أول المدة", "Opening Inventory"
                    If Send = True Then
                        Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - (Total * MSolM), Users_Digits)
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Total * MSolM), Users_Digits)
                        Stock_A_FNum1 = Math.Round(Stock_A_FNum1 - Qty, Users_Digits)
                        Stock_B_FNum1 = Math.Round(Stock_B_FNum1 - Qty, Users_Digits)
                        Stock_A_FNum2 = Math.Round(Stock_A_FNum2 - Serial, Users_Digits)
                        Stock_B_FNum2 = Math.Round(Stock_B_FNum2 - Serial, Users_Digits)
                    End If
                    Stock_A_UFNum1 = Math.Round(Stock_A_UFNum1 - Qty, Users_Digits)
                    Stock_B_UFNum1 = Math.Round(Stock_B_UFNum1 - Qty, Users_Digits)
                    Stock_A_UFNum2 = Math.Round(Stock_A_UFNum2 - Serial, Users_Digits)
                    Stock_B_UFNum2 = Math.Round(Stock_B_UFNum2 - Serial, Users_Digits)
            End Select
            ' Any NoInv not listed above changes no counter, but the steps below still run and the
            ' update is still written.
            If Send = True Then
                Stock_A_SolRet -= (SolRet * MSolM)
                Stock_B_SolRet -= (SolRet * MSolM)
                ' Current stock is In + F - Out. For example, In 10, F 5 and Out 3 give 12. It is
                ' recomputed here only when Send is set, because only then did those inputs
                ' change.
                Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            ' The U* current figures are always rebuilt, matching the U* totals that changed
            ' whatever Send was.
            Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
            Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
            ' Every adjusted Stock_A and Stock_B field is written back for this item and its
            ' stock, measure and colour.
            Call UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
        End If
        ' Clears every table in the shared dataset so the next caller starts without this item's
        ' rows.
        DS.Clear()

    End Sub

End Module
