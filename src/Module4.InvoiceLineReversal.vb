' Backs a single invoice line out of an item's running balances. The item row is read by code into
' the shared DataSet, and Read_Stock_A and Open_Stock_B are called to prepare the shared Stock_A_*
' (item) and Stock_B_* (store) totals that the rest of the method adjusts. A currency ratio and
' the line's share of invoice-wide amounts are worked out, then the invoice type picks which
' counters move and in which direction. The adjusted fields are passed on through
' UpDate_Stock_A_B, and the shared DataSet is emptied on every exit path.
Imports SALES.MdlConnection
Imports SALES.Module1

Partial Module Module4
    ''' <summary>
    ''' Reverses one invoice line in the item totals and the per-store totals. Any runtime error is
    ''' passed to the caller after the shared DataSet is cleared.
    ''' </summary>
    Public Sub Remove_Items_Balance(ByVal NoInv As String, ByVal Money As String, ByVal SolM As Double, ByVal TTotal As Double, ByVal SolOther As Double, ByVal SolH As Double, ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal Total As Double, ByVal SolRet As Double, ByVal NumInv As Integer, ByVal BPay As String)
        ' Stays zero when TTotal is zero, so that line then reverses only Total times the ratio.
        Dim SNet As Double = 0
        ' The Try has no Catch: errors still reach the caller, but the Finally first empties DS.
        Try
        ' Single quotes in the code are doubled so the literal stays intact. If no row matches,
        ' the method skips all balance work and only clears DS.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            ' Seeded with the line's own SolM. If the item's currency matches the invoice's Money,
            ' this value is kept and the ratio below comes out as 1.
            MSolM = SolM
            ' Called before any counter is changed, with the same store key that UpDate_Stock_A_B
            ' gets at the end.
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, Stock, Mensure, SColor)
            If Not DS.Tables("Stock_A").Rows(0).Item("Money").ToString = Money Then
                ' Looks up the invoice-level row for the item's currency. Its blank CodeB marks it
                ' as not tied to a line, and the lookup is limited to this NumInv.
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    ' If several rows match, only the first one's SolM is used. The string is
                    ' converted implicitly to the numeric MSolM.
                    MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                End If
                ' Emptied at once so a later read into Stock_D does not see this invoice's rows.
                DS.Tables("Stock_D").Clear()
            End If
            ' Users_Check(33) picks the direction of the ratio. For example, with a Stock_D SolM
            ' of 4 and a line SolM of 2, the ratio is 0.5 when the check is true and 2 when it is
            ' false. It is rounded to 5 places in both cases.
            If Users_Check(33) Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If

            ' The line's proportional share of (SolOther - SolH) across the invoice total, in item
            ' currency. For example, Total 100, SolOther 20, SolH 5, TTotal 500 and ratio 1 give
            ' 100*15/500 = 3.
            If Not TTotal = 0 Then
                SNet = Math.Round(Total * (SolOther - SolH) / TTotal * MSolM, Users_Digits)
            Else
                SNet = 0
            End If

            ' Any NoInv not listed in these cases changes no value or count total. SolRet and the
            ' on-hand figures below are still processed.
            Select Case NoInv
                Case "مشتريات", "إدخال", "إدخال أمانات", "Purchases", "Products In", "Secretariats In"
                    ' Send gates the value (Rased) and the unprefixed counts. The U-prefixed
                    ' counts below move whether or not Send is set.
                    If Send Then
                        Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - (Total * MSolM) - SNet, Users_Digits)
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Total * MSolM) - SNet, Users_Digits)
                        ' The quantity counts only move when SType matches Type1 or Type2. If
                        ' neither matches, the value totals still change but no count does.
                        If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                            Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                            Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                        ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                            Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - Qty, Users_Digits)
                            Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Qty, Users_Digits)
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                        Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                        Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                        Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - Qty, Users_Digits)
                        Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Qty, Users_Digits)
                    End If
                ' Sales-type lines mirror the inbound case, but on Rased2 and the Out counters.
                Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                    If Send Then
                        Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - (Total * MSolM) - SNet, Users_Digits)
                        Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - (Total * MSolM) - SNet, Users_Digits)
                        If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                            Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - Qty, Users_Digits)
                            Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - Qty, Users_Digits)
                        ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                            Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - Qty, Users_Digits)
                            Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - Qty, Users_Digits)
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                        Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - Qty, Users_Digits)
                        Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                        Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - Qty, Users_Digits)
                        Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - Qty, Users_Digits)
                    End If
                ' Reversing a return runs in the opposite direction: value and In counts are added
                ' back, because the return had reduced them.
                Case "مر.مشتريات", "Returned Purchases"
                    If Send Then
                        Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + (Total * MSolM) + SNet, Users_Digits)
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Total * MSolM) + SNet, Users_Digits)
                        If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                            Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, Users_Digits)
                            Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                        ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                            Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + Qty, Users_Digits)
                            Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Qty, Users_Digits)
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                        Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, Users_Digits)
                        Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                        Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + Qty, Users_Digits)
                        Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Qty, Users_Digits)
                    End If
                ' Returned sales add back to Rased2 and the Out counters, mirroring the sales
                ' case.
                Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                    If Send Then
                        Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + (Total * MSolM) + SNet, Users_Digits)
                        Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + (Total * MSolM) + SNet, Users_Digits)
                        If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                            Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + Qty, Users_Digits)
                            Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + Qty, Users_Digits)
                        ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                            Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + Qty, Users_Digits)
                            Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + Qty, Users_Digits)
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                        Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + Qty, Users_Digits)
                        Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                        Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + Qty, Users_Digits)
                        Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + Qty, Users_Digits)
                    End If
                ' Opening stock reverses only Total times the ratio. SNet is not included, and the
                ' quantity goes to the FNum counters rather than In/Out.
                Case "أول المدة", "Opening Inventory"
                    If Send Then
                        Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - (Total * MSolM), Users_Digits)
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Total * MSolM), Users_Digits)
                        If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                            Stock_A_FNum1 = Math.Round(Stock_A_FNum1 - Qty, Users_Digits)
                            Stock_B_FNum1 = Math.Round(Stock_B_FNum1 - Qty, Users_Digits)
                        ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                            Stock_A_FNum2 = Math.Round(Stock_A_FNum2 - Qty, Users_Digits)
                            Stock_B_FNum2 = Math.Round(Stock_B_FNum2 - Qty, Users_Digits)
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                        Stock_A_UFNum1 = Math.Round(Stock_A_UFNum1 - Qty, Users_Digits)
                        Stock_B_UFNum1 = Math.Round(Stock_B_UFNum1 - Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                        Stock_A_UFNum2 = Math.Round(Stock_A_UFNum2 - Qty, Users_Digits)
                        Stock_B_UFNum2 = Math.Round(Stock_B_UFNum2 - Qty, Users_Digits)
                    End If
            End Select

            ' SolRet is scaled by the same ratio but, unlike the other totals, is not rounded to
            ' Users_Digits.
            If Send Then
                Stock_A_SolRet = Stock_A_SolRet - (SolRet * MSolM)
                Stock_B_SolRet = Stock_B_SolRet - (SolRet * MSolM)
                ' On-hand is recomputed as In + opening - Out after the adjustments. For example,
                ' In 10, opening 5 and Out 4 give 11.
                Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            ' The U-prefixed on-hand figures are always recomputed, because their inputs change
            ' even when Send is false.
            Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
            Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)

            ' Must run after all the recomputes above, so the stored on-hand figures match the
            ' adjusted In/Out/opening counts.
            UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
        End If
        Finally
        ' Clears every table in the shared DataSet, including Stock_A. This runs on success, on no
        ' match and on error.
        DS.Clear()
        End Try
    End Sub
End Module
