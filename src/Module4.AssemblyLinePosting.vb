' Posts one invoice line against an item's running balances, which live in module-level counters
' shared by the Stock_A and Stock_B routines. Add_Balance_Items looks the item up by code into the
' shared DataSet DS, calls Read_Stock_A and Open_Stock_B, and derives a currency ratio from SolM
' and, when the item's currency differs from Money, from a Stock_D row for the invoice. It then
' adds quantities and converted amounts to counters chosen by CodeInv and SType, recomputes
' current balances, calls UpDate_Stock_A_B and sets PassGo. Counters prefixed U move whether or
' not Send is True; the others move only when it is.
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Data.OleDb

Partial Module Module4

    ''' <summary>
    ''' CodeInv 0 moves out-counters, 1 moves in-counters and purchase prices, and 2 shifts quantity
    ''' between the two unit types. Any other value changes no counters but still recomputes
    ''' balances and calls UpDate_Stock_A_B. When BCode matches no Stock_A row, only DS is cleared.
    ''' </summary>
    Public Sub Add_Balance_Items(ByVal CodeInv As Byte, ByVal R As Double, ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal UPrice As Double, ByVal Total As Double, ByVal Money As String, ByVal SolM As Double, ByVal NumInv As Integer, ByVal SDate As Date, ByVal BPay As String)
        ' Any runtime error other than in the row-count check skips only the failing statement, so
        ' the remaining counters are still updated and saved.
        On Error Resume Next
        ' Per-unit price of the line including R, later scaled by the currency ratio; it stays 0
        ' when Qty is 0.
        Dim UPriceM As Double = 0
        ' Single quotes in the code are doubled so the value stays inside the SQL literal; every
        ' later step reads row 0 of this table.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        On Error GoTo 0
        Dim HasRows As Boolean = DS.Tables("Stock_A").Rows.Count > 0
        On Error Resume Next
        If HasRows Then
            Read_Stock_A()
            ' Starting the ratio at SolM means that, when the currencies match or no Stock_D row
            ' is found, the ratio below comes out as 1.
            MSolM = SolM
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, Stock, Mensure, SColor)
            If Not DS.Tables("Stock_A").Rows(0).Item("Money").ToString = Money Then
                Add_Money_To_Stock_D(Money, SDate, NumInv, DS.Tables("Stock_A").Rows(0).Item("Money").ToString, True)
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    ' If the stored value does not convert to a number, On Error Resume Next
                    ' leaves MSolM at SolM.
                    MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                End If
                ' Empties the Stock_D table so its rows are not left in DS for later reads.
                DS.Tables("Stock_D").Clear()
            End If
            ' Users_Check(33) sets the direction of the ratio; with SolM 2 and a Stock_D SolM of 4
            ' it gives 0.5 when True and 2 when False.
            If Users_Check(33) = True Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If
            If Qty <> 0 Then
                ' Example: R 10, Total 90 and Qty 5 give 20 per unit; a ratio of 0.5 then makes it
                ' 10.
                UPriceM = (R + Total) / Qty
            Else
                UPriceM = 0
            End If
            ' R is kept in converted form because the CodeInv 1 branch adds it to Rased1.
            R = Math.Round(R * MSolM, CInt(Users_Digits))
            UPriceM = Math.Round(UPriceM * MSolM, CInt(Users_Digits))
            If CodeInv = 0 Then
                If Send = True Then
                    Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + (Total * MSolM), CInt(Users_Digits))
                    Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + (Total * MSolM), CInt(Users_Digits))
                    ' When SType matches neither Type1 nor Type2, only the Rased2 total changes.
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + Qty, CInt(Users_Digits))
                        Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + Qty, CInt(Users_Digits))
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + Qty, CInt(Users_Digits))
                        Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + Qty, CInt(Users_Digits))
                    End If
                End If
                If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                    Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + Qty, CInt(Users_Digits))
                    Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + Qty, CInt(Users_Digits))
                ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                    Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + Qty, CInt(Users_Digits))
                    Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + Qty, CInt(Users_Digits))
                End If
            ElseIf CodeInv = 1 Then
                If Send = True Then
                    ' R has already been scaled by MSolM, so only Total needs the ratio here.
                    Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + (Total * MSolM) + R, CInt(Users_Digits))
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Total * MSolM) + R, CInt(Users_Digits))
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, CInt(Users_Digits))
                        Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, CInt(Users_Digits))
                        ' Purchase prices are refreshed only for lines with a nonzero unit price.
                        If Not UPrice = 0 Then
                            ' Pur03 keeps the highest unit price seen and Pur02 the latest one.
                            If Pur03 <= UPriceM Then Pur03 = UPriceM
                            Pur02 = Math.Round(UPriceM, CInt(Users_Digits))
                            Pur01 = Math.Round(UPrice * MSolM, CInt(Users_Digits))
                            ' R is reused as the total quantity in Type1 units, with Type2 amounts
                            ' divided by NumType. Example: NumIn1 10, FNum1 2, NumIn2 24, FNum2 0
                            ' and NumType 12 give 14.
                            R = Math.Round(Stock_A_NumIn1 + CDbl(Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString)) + (CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumIn2").ToString)) / CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))) + (CDbl(Val(DS.Tables("Stock_A").Rows(0)("FNum2").ToString)) / CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                            ' Pur04 is the running amount Rased1 averaged over that quantity; it
                            ' is 0 when the quantity is 0.
                            If Not R = 0 Then Pur04 = Math.Round(Stock_A_Rased1 / R, CInt(Users_Digits)) Else Pur04 = 0
                            ' Pur05 keeps the lowest unit price, and a stored 0 counts as not yet
                            ' set.
                            If Pur05 >= UPriceM Or Pur05 = 0 Then Pur05 = UPriceM
                            ' The Pur1x values are the Pur0x values expressed per Type2 unit; for
                            ' example, Pur01 of 24 with NumType 12 gives 2.
                            Pur11 = Math.Round(Pur01 / CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                            Pur12 = Math.Round(Pur02 / CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                            Pur13 = Math.Round(Pur03 / CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                            Pur14 = Math.Round(Pur04 / CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                            Pur15 = Math.Round(Pur05 / CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                        End If
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + Qty, CInt(Users_Digits))
                        Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Qty, CInt(Users_Digits))
                        If Not UPrice = 0 Then
                            ' This branch mirrors the Type1 branch in Type2 units: Pur11–Pur15 are
                            ' computed first and Pur01–Pur05 are derived by multiplying by
                            ' NumType.
                            If Pur13 <= UPriceM Then Pur13 = UPriceM
                            Pur12 = Math.Round(UPriceM, CInt(Users_Digits))
                            Pur11 = Math.Round(UPrice * MSolM, CInt(Users_Digits))
                            ' Quantity in Type2 units; for example, NumIn2 5, FNum2 1, NumIn1 2
                            ' and FNum1 0 with NumType 12 give 30.
                            R = Math.Round(Stock_A_NumIn2 + CDbl(Val(DS.Tables("Stock_A").Rows(0)("FNum2").ToString)) + (CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumIn1").ToString)) * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))) + (CDbl(Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString)) * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                            If Not R = 0 Then Pur14 = Math.Round(Stock_A_Rased1 / R, CInt(Users_Digits)) Else Pur14 = 0
                            If Pur15 >= UPriceM Or Pur15 = 0 Then Pur15 = UPriceM
                            Pur01 = Math.Round(Pur11 * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                            Pur02 = Math.Round(Pur12 * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                            Pur03 = Math.Round(Pur13 * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                            Pur04 = Math.Round(Pur14 * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                            Pur05 = Math.Round(Pur15 * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), CInt(Users_Digits))
                        End If
                    End If
                End If
                If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                    Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, CInt(Users_Digits))
                    Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, CInt(Users_Digits))
                ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                    Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + Qty, CInt(Users_Digits))
                    Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Qty, CInt(Users_Digits))
                End If
            ElseIf CodeInv = 2 Then
                If Send = True Then
                    ' A positive Qty moves stock into Type1 and removes NumType times as much from
                    ' Type2; Qty 2 with NumType 12 adds 2 and subtracts 24. A negative Qty
                    ' reverses this, and a Qty of 0 changes nothing.
                    If Qty > 0 Then
                        Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, CInt(Users_Digits))
                        Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, CInt(Users_Digits))

                        Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - (Qty * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                        Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - (Qty * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                    ElseIf Qty < 0 Then
                        Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - (Math.Abs(Qty)), CInt(Users_Digits))
                        Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - (Math.Abs(Qty)), CInt(Users_Digits))


                        Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + (Math.Abs(Qty) * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                        Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + (Math.Abs(Qty) * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                    End If
                End If
                ' The U counters receive the same conversion whether or not Send is True.
                If Qty > 0 Then
                    Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, CInt(Users_Digits))
                    Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, CInt(Users_Digits))

                    Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - (Qty * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                    Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - (Qty * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                ElseIf Qty < 0 Then
                    Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - (Math.Abs(Qty)), CInt(Users_Digits))
                    Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - (Math.Abs(Qty)), CInt(Users_Digits))

                    Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + (Math.Abs(Qty) * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                    Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + (Math.Abs(Qty) * CDbl(Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString))), CInt(Users_Digits))
                End If
            End If
            If Send = True Then
                ' The current balance of each type is received plus the first quantity minus
                ' issued; it is recomputed only when Send is True.
                Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, CInt(Users_Digits))
                Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, CInt(Users_Digits))
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, CInt(Users_Digits))
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, CInt(Users_Digits))
            End If
            ' The U balances are always recomputed, so they include this line even when Send is
            ' False.
            Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, CInt(Users_Digits))
            Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, CInt(Users_Digits))
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, CInt(Users_Digits))
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, CInt(Users_Digits))

            ' This call comes after every balance has been recomputed, so it sees the final
            ' values.
            UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)


            ' PassGo is True only when a Stock_A balance of either type is negative, NoPec equals
            ' the shown literal and Users_Check(18) is True. When Send is False, the NumNow values
            ' tested here were not recomputed by this call.
            If (Stock_A_NumNow1 < 0 Or Stock_A_NumNow2 < 0) And DS.Tables("Stock_A").Rows(0)("NoPec").ToString = "مخزنية" And Users_Check(18) = True Then
                PassGo = True
            Else
                PassGo = False
            End If
        End If
        ' Clears every table in the shared DS, including when no Stock_A row was found; PassGo
        ' then keeps its previous value.
        DS.Clear()
    End Sub

End Module
