' Reverses an invoice line's earlier effect on the Stock_A and Stock_B balance fields of one item
' code. It looks up the code in Stock_A, then calls Read_Stock_A and Open_Stock_B before any
' balance field is touched, and calls UpDate_Stock_A_B only after all fields are adjusted. A
' currency ratio scales the money amounts, and CodeInv picks whether outgoing (0) or incoming (1)
' counters are reduced. The shared DS dataset is cleared on every exit path.
Partial Module Module8
    Public Sub Remove_Balance_Items11(ByVal CodeInv As Byte, _
                                     ByVal TTotal2 As Double, _
                                     ByVal SolOther As Double, _
                                     ByVal Send As Boolean, _
                                     ByVal BCode As String, _
                                     ByVal Stock As String, _
                                     ByVal Mensure As String, _
                                     ByVal SColor As String, _
                                     ByVal Serial As Double, _
                                     ByVal Qty As Double, _
                                     ByVal Total As Double, _
                                     ByVal Money As String, _
                                     ByVal SolM As Double, _
                                     ByVal NumInv As Integer, _
                                     ByVal BPay As String)
        Dim TotSuoj As Double = 0
        Try
        ' Doubling apostrophes keeps a code such as O'Brien inside the SQL string literal.
        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        ' An unknown code changes nothing, and the Finally block still clears DS.
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Call Read_Stock_A()
            MSolM = SolM
            Call Open_Stock_B(CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString), BCode, BPay, Stock, _
                              Mensure, SColor)
            ' When both currencies match, MSolM keeps SolM, so the ratio below becomes 1.
            If Not DS.Tables("Stock_A").Rows(0).Item("Money").ToString = Money Then
                Call Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                ' Only the first matching row is used. If none matches, MSolM stays SolM and the
                ' ratio is again 1.
                If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = CDbl(DS.Tables("Stock_D").Rows(0).Item("SolM").ToString)
                ' Emptying Stock_D stops its rows from leaking into the next query that fills that
                ' table.
                DS.Tables("Stock_D").Clear()
            End If
            ' Setting 33 picks the ratio's direction. With SolM 3.75 and a stored rate of 1, it
            ' gives 3.75 when set and 1/3.75 = 0.26667 otherwise.
            If Users_Check(33) = True Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If
            ' Posted counters (Rased, NumIn and NumOut) change only when Send is True, but the U
            ' counters always change. A CodeInv other than 0 or 1 adjusts no counter, yet the
            ' totals are still recomputed and saved.
            If CodeInv = 0 Then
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
            ElseIf CodeInv = 1 Then
                ' TotSuoj is this line's share of SolOther. For example, Total 200 of TTotal2 1000
                ' with SolOther 50 and ratio 1 gives 10. A zero TTotal2 yields 0 instead of
                ' dividing by zero.
                If TTotal2 <> 0 Then
                    TotSuoj = Math.Round(((Total * SolOther / TTotal2) * MSolM), Users_Digits)
                Else
                    TotSuoj = 0
                End If
                If Send = True Then
                    Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - (Total * MSolM) - TotSuoj, Users_Digits)
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Total * MSolM) - TotSuoj, Users_Digits)
                    Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                    Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                    Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - Serial, Users_Digits)
                    Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Serial, Users_Digits)
                End If
                Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - Serial, Users_Digits)
                Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Serial, Users_Digits)
            End If

            ' Current balance is incoming plus opening minus outgoing, recomputed from the
            ' adjusted counters.
            If Send = True Then
                Stock_A_NumNow1 = Math.Round((Stock_A_NumIn1 + Stock_A_FNum1) - Stock_A_NumOut1, Users_Digits)
                Stock_A_NumNow2 = Math.Round((Stock_A_NumIn2 + Stock_A_FNum2) - Stock_A_NumOut2, Users_Digits)
                Stock_B_NumNow1 = Math.Round((Stock_B_NumIn1 + Stock_B_FNum1) - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round((Stock_B_NumIn2 + Stock_B_FNum2) - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_A_UNumNow1 = Math.Round((Stock_A_UNumIn1 + Stock_A_UFNum1) - Stock_A_UNumOut1, Users_Digits)
            Stock_A_UNumNow2 = Math.Round((Stock_A_UNumIn2 + Stock_A_UFNum2) - Stock_A_UNumOut2, Users_Digits)
            Stock_B_UNumNow1 = Math.Round((Stock_B_UNumIn1 + Stock_B_UFNum1) - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round((Stock_B_UNumIn2 + Stock_B_UFNum2) - Stock_B_UNumOut2, Users_Digits)

            Call UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
        End If
        Finally
            ' The block has no Catch, so errors still propagate, but DS is cleared first.
            DS.Clear()
        End Try
    End Sub

End Module
