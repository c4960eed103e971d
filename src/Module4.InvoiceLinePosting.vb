' Posts one invoice line into an item's running stock figures. Add_Items_Balance looks up the
' item's Stock_A row by code, opens the matching Stock_B record, and works out a rate factor
' between the invoice's money and the item's money. It then branches on the invoice kind to raise
' or lower inbound, outbound or opening quantities, value totals, and cost or sale price figures,
' all held in module-level variables. Type1 and Type2 unit figures are kept in step through the
' row's NumType factor. The results go to UpDate_Stock_A_B, PassGo is set, and DS is cleared.
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Management
Partial Module Module4
    ''' <summary>
    ''' NoInv picks the posting branch, SolM is the invoice's rate, and R is an extra amount added
    ''' on top of Total. SolRet is reset to 0 and set again only on sales and returned sales.
    ''' U-prefixed counters move on every call. Value totals, price figures and the other counters
    ''' move only when Send is True. If BCode matches no Stock_A row, nothing is posted and SolRet
    ''' and PassGo are left untouched.
    ''' </summary>
    Public Sub Add_Items_Balance(ByVal NoInv As String, ByVal Money As String, ByVal SolM As Double, ByVal R As Double, ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal UPrice As Double, ByVal Total As Double, ByRef SolRet As Double, ByVal NumInv As Integer, ByVal SDate As Date, ByVal BPay As String)
        ' Any runtime error is passed to the caller, so no later step runs after a failed one.
        On Error GoTo 0
        ' Per-unit figure for this line: (R + Total) / Qty, converted to the item's money. Inbound
        ' kinds use it as the unit cost, and outbound kinds use it as the unit sale value when
        ' working out SolRet.
        Dim MPur06 As Double = 0
        ' Single quotes in the code are doubled, so a code that contains an apostrophe still forms
        ' a valid literal.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            ' MSolM starts as the invoice rate. When the item's Money equals the invoice's Money,
            ' the ratio below is SolM/SolM = 1, so no conversion happens.
            MSolM = SolM
            Open_Stock_B(DS.Tables("Stock_A").Rows(0)("Number").ToString, BCode, BPay, Stock, Mensure, SColor)
            If DS.Tables("Stock_A").Rows(0)("Money").ToString <> Money Then
                ' Add_Money_To_Stock_D is called before the lookup below. That lookup reads the
                ' Stock_D SolM stored for this invoice number and the item's Money value.
                Add_Money_To_Stock_D(Money, SDate, NumInv, DS.Tables("Stock_A").Rows(0)("Money").ToString, True)
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0)("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    ' The text value is converted implicitly to Double. If no Stock_D row is
                    ' found, MSolM keeps SolM and the factor falls back to 1.
                    MSolM = DS.Tables("Stock_D").Rows(0)("SolM").ToString
                End If
                ' Only the Stock_D rows are cleared here, so the Stock_A row stays available for
                ' the rest of the method.
                DS.Tables("Stock_D").Clear()
            End If
            ' Users_Check(33) flips which rate is the numerator. With SolM 2 and a stored rate of
            ' 0.5, the factor is 2/0.5 = 4 when true and 0.5/2 = 0.25 when false. Every later
            ' amount is multiplied by this factor to move into the item's money, and SolRet is
            ' divided by it to move back.
            If Users_Check(33) Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If
            ' With R 10, Total 90 and Qty 4, MPur06 = 25. A zero Qty skips the division and leaves
            ' MPur06 at 0.
            If Qty <> 0 Then
                MPur06 = ((R + Total) / Qty)
                SolRet = 0
            Else
                MPur06 = 0
                SolRet = 0
            End If
            ' R and MPur06 are converted before any branch adds them to the totals. With factor 2,
            ' MPur06 25 becomes 50, rounded to Users_Digits.
            R = Math.Round(R * MSolM, Users_Digits)
            MPur06 = Math.Round(MPur06 * MSolM, Users_Digits)
            ' NoInv must match one label exactly, in Arabic or English. Any other text changes no
            ' quantities, but the now-quantities are still recomputed and UpDate_Stock_A_B still
            ' runs.
            Select Case NoInv
                Case "مشتريات", "إدخال", "إدخال أمانات", "Purchases", "Products In", "Secretariats In"
                    If Send = True Then
                        ' The inbound value total grows by the converted Total plus the converted
                        ' R. This happens before the unit check, so it changes even when SType
                        ' matches neither Type1 nor Type2.
                        Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + (Total * MSolM) + R, Users_Digits)
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Total * MSolM) + R, Users_Digits)
                        ' SType is compared with the row's Type1 first and Type2 second. Only the
                        ' matching unit's counters move.
                        If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                            Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, Users_Digits)
                            Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                            ' A zero unit price leaves every cost figure as it was, so free lines
                            ' do not pull the latest, highest, lowest or average cost.
                            If UPrice <> 0 Then
                                ' Pur03 keeps the highest unit cost seen so far, and Pur02 the
                                ' latest one, including R. Pur01 takes the bare unit price without
                                ' R.
                                If Pur03 <= MPur06 Then Pur03 = MPur06
                                Pur02 = Math.Round(MPur06, Users_Digits)
                                Pur01 = Math.Round(UPrice * MSolM, Users_Digits)
                                ' R is reused here as the item's total inbound count in Type1
                                ' units: updated NumIn1 plus the row's FNum1, plus the row's Type2
                                ' counts divided by NumType. With NumIn1 10, FNum1 2, NumIn2 24,
                                ' FNum2 0 and NumType 12, R = 14.
                                R = Math.Round(Stock_A_NumIn1 + Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString) + Val(DS.Tables("Stock_A").Rows(0)("NumIn2").ToString) / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString) + Val(DS.Tables("Stock_A").Rows(0)("FNum2").ToString) / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                If R <> 0 Then
                                    ' Average cost per Type1 unit is the inbound value total over
                                    ' that count, for example 700 / 14 = 50. A zero count gives 0
                                    ' instead of dividing.
                                    Pur04 = Math.Round(Stock_A_Rased1 / R, Users_Digits)
                                Else
                                    Pur04 = 0
                                End If
                                ' Pur05 keeps the lowest unit cost, and 0 counts as unset. A first
                                ' cost of 30 is taken, then 25 replaces it, but 40 does not.
                                If Pur05 >= MPur06 Or Pur05 = 0 Then Pur05 = MPur06
                                ' Type2 figures are the Type1 figures divided by NumType. With
                                ' NumType 12, Pur01 60 gives Pur11 5.
                                Pur11 = Math.Round(Pur01 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur12 = Math.Round(Pur02 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur13 = Math.Round(Pur03 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur14 = Math.Round(Pur04 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur15 = Math.Round(Pur05 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            End If
                        ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                            Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + Qty, Users_Digits)
                            Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Qty, Users_Digits)
                            If UPrice <> 0 Then
                                ' This is the Type2 mirror of the block above: the highest, latest
                                ' and bare price are kept per Type2 unit instead.
                                If Pur13 <= MPur06 Then Pur13 = MPur06
                                Pur12 = Math.Round(MPur06, Users_Digits)
                                Pur11 = Math.Round(UPrice * MSolM, Users_Digits)
                                ' The count is in Type2 units: updated NumIn2 plus FNum2, plus the
                                ' row's Type1 counts times NumType. With NumIn2 5, FNum2 0, NumIn1
                                ' 2, FNum1 0 and NumType 12, R = 29.
                                R = Math.Round(Stock_A_NumIn2 + Val(DS.Tables("Stock_A").Rows(0)("FNum2").ToString) + Val(DS.Tables("Stock_A").Rows(0)("NumIn1").ToString) * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString) + Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString) * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                If R <> 0 Then
                                    Pur14 = Math.Round(Stock_A_Rased1 / R, Users_Digits)
                                Else
                                    Pur14 = 0
                                End If
                                If Pur15 >= MPur06 Or Pur15 = 0 Then Pur15 = MPur06
                                ' The Type1 figures are rebuilt from the Type2 ones by multiplying
                                ' by NumType, so both units stay consistent. With NumType 12,
                                ' Pur11 5 gives 60.
                                Pur01 = Math.Round(Pur11 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur02 = Math.Round(Pur12 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur03 = Math.Round(Pur13 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur04 = Math.Round(Pur14 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur05 = Math.Round(Pur15 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            End If
                        End If
                    End If
                    ' The U counters move whether or not Send is True, so they track every posted
                    ' line, including unsent ones.
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, Users_Digits)
                        Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + Qty, Users_Digits)
                        Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Qty, Users_Digits)
                    End If
                Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                    If Send = True Then
                        ' The outbound value total grows by the converted Total plus R, just as
                        ' the inbound total does for purchases.
                        Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + (Total * MSolM) + R, Users_Digits)
                        Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + (Total * MSolM) + R, Users_Digits)
                        If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                            Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + Qty, Users_Digits)
                            Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + Qty, Users_Digits)
                            If UPrice <> 0 Then
                                ' LSale1 holds the latest converted sale price, OSale1 the highest
                                ' and WSale1 the lowest, with 0 treated as unset. The comparisons
                                ' use the unrounded product, but the stored value is rounded.
                                LSale1 = Math.Round(UPrice * MSolM, Users_Digits)
                                If OSale1 <= UPrice * MSolM Then OSale1 = Math.Round(UPrice * MSolM, Users_Digits)
                                If WSale1 >= UPrice * MSolM Or WSale1 = 0 Then WSale1 = Math.Round(UPrice * MSolM, Users_Digits)
                                ' The outbound count is in Type1 units: updated NumOut1 plus the
                                ' row's NumOut2 / NumType. The average sale price is the outbound
                                ' value total over that count, or 0 when the count is zero.
                                R = Math.Round(Stock_A_NumOut1 + Val(DS.Tables("Stock_A").Rows(0)("NumOut2").ToString) / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                If R <> 0 Then
                                    ASale1 = Math.Round(Stock_A_Rased2 / R, Users_Digits)
                                Else
                                    ASale1 = 0
                                End If
                                LSale2 = Math.Round(LSale1 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                OSale2 = Math.Round(OSale1 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                WSale2 = Math.Round(WSale1 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                ASale2 = Math.Round(ASale1 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            End If
                            ' The two "Secretariats Out" labels skip the profit step, so SolRet
                            ' stays 0 for them.
                            If NoInv <> "إخراج أمانات" And NoInv <> "Secretariats Out" Then
                                ' NoTK selects which cost figure is set against the sale: Pur02
                                ' (latest), Pur03 (running highest), Pur04 (average), Pur05
                                ' (running lowest) or Pur06. SolRet = (unit sale − cost) × Qty ÷
                                ' factor, so it is in the invoice's money. With MPur06 50, Pur04
                                ' 40, Qty 4 and factor 2, SolRet = 20. Unmatched NoTK text leaves
                                ' SolRet at 0.
                                If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then
                                    SolRet = Math.Round(((MPur06 - Pur02) * Qty) / MSolM, Users_Digits)
                                ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then
                                    SolRet = Math.Round(((MPur06 - Pur03) * Qty) / MSolM, Users_Digits)
                                ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then
                                    SolRet = Math.Round(((MPur06 - Pur04) * Qty) / MSolM, Users_Digits)
                                ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then
                                    SolRet = Math.Round(((MPur06 - Pur05) * Qty) / MSolM, Users_Digits)
                                ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then
                                    SolRet = Math.Round(((MPur06 - Pur06) * Qty) / MSolM, Users_Digits)
                                End If
                            End If
                        ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                            Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + Qty, Users_Digits)
                            Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + Qty, Users_Digits)
                            If UPrice <> 0 Then
                                ' This is the Type2 mirror of the sale price tracking. The Type1
                                ' prices are rebuilt afterwards by multiplying by NumType.
                                LSale2 = Math.Round(UPrice * MSolM, Users_Digits)
                                If OSale2 <= UPrice * MSolM Then OSale2 = Math.Round(UPrice * MSolM, Users_Digits)
                                If WSale2 >= UPrice * MSolM Or WSale2 = 0 Then WSale2 = Math.Round(UPrice * MSolM, Users_Digits)
                                ' The outbound count is in Type2 units: updated NumOut2 plus the
                                ' row's NumOut1 × NumType.
                                R = Math.Round(Stock_A_NumOut2 + Val(DS.Tables("Stock_A").Rows(0)("NumOut1").ToString) * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                If R <> 0 Then
                                    ASale2 = Math.Round(Stock_A_Rased2 / R, Users_Digits)
                                Else
                                    ASale2 = 0
                                End If
                                LSale1 = Math.Round(LSale2 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                OSale1 = Math.Round(OSale2 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                WSale1 = Math.Round(WSale2 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                ASale1 = Math.Round(ASale2 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            End If
                            If NoInv <> "إخراج أمانات" And NoInv <> "Secretariats Out" Then
                                ' Type2 sales compare against the per-Type2-unit cost figures
                                ' Pur12 to Pur16 instead of Pur02 to Pur06.
                                If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then
                                    SolRet = Math.Round(((MPur06 - Pur12) * Qty) / MSolM, Users_Digits)
                                ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then
                                    SolRet = Math.Round(((MPur06 - Pur13) * Qty) / MSolM, Users_Digits)
                                ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then
                                    SolRet = Math.Round(((MPur06 - Pur14) * Qty) / MSolM, Users_Digits)
                                ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then
                                    SolRet = Math.Round(((MPur06 - Pur15) * Qty) / MSolM, Users_Digits)
                                ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then
                                    SolRet = Math.Round(((MPur06 - Pur16) * Qty) / MSolM, Users_Digits)
                                End If
                            End If
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + Qty, Users_Digits)
                        Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + Qty, Users_Digits)
                        Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + Qty, Users_Digits)
                    End If
                ' A returned purchase takes value and inbound quantity back out but leaves every
                ' cost figure unchanged.
                Case "مر.مشتريات", "Returned Purchases"
                    If Send = True Then
                        Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - (Total * MSolM) - R, Users_Digits)
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Total * MSolM) - R, Users_Digits)
                        If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                            Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                            Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                        ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                            Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - Qty, Users_Digits)
                            Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Qty, Users_Digits)
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                        Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - Qty, Users_Digits)
                        Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Qty, Users_Digits)
                    End If
                ' A returned sale reduces the outbound value and quantity and leaves the sale
                ' price figures unchanged. SolRet is the negative of the same profit formula, so
                ' it cancels the profit booked by the sale. Unlike sales, no label here skips that
                ' step.
                Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                    If Send = True Then
                        Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - (Total * MSolM) - R, Users_Digits)
                        Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - (Total * MSolM) - R, Users_Digits)
                        If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                            Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - Qty, Users_Digits)
                            Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - Qty, Users_Digits)
                            ' With MPur06 50, Pur02 40, Qty 4 and factor 2, SolRet is −20, which
                            ' adds −40 to Stock_A_SolRet below.
                            If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then
                                SolRet = -Math.Round(((MPur06 - Pur02) * Qty) / MSolM, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then
                                SolRet = -Math.Round(((MPur06 - Pur03) * Qty) / MSolM, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then
                                SolRet = -Math.Round(((MPur06 - Pur04) * Qty) / MSolM, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then
                                SolRet = -Math.Round(((MPur06 - Pur05) * Qty) / MSolM, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then
                                SolRet = -Math.Round(((MPur06 - Pur06) * Qty) / MSolM, Users_Digits)
                            End If
                        ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                            Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - Qty, Users_Digits)
                            Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - Qty, Users_Digits)
                            If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then
                                SolRet = -Math.Round(((MPur06 - Pur12) * Qty) / MSolM, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then
                                SolRet = -Math.Round(((MPur06 - Pur13) * Qty) / MSolM, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then
                                SolRet = -Math.Round(((MPur06 - Pur14) * Qty) / MSolM, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then
                                SolRet = -Math.Round(((MPur06 - Pur15) * Qty) / MSolM, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then
                                SolRet = -Math.Round(((MPur06 - Pur16) * Qty) / MSolM, Users_Digits)
                            End If
                        End If
                    End If
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - Qty, Users_Digits)
                        Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - Qty, Users_Digits)
                        Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - Qty, Users_Digits)
                    End If
                Case "أول المدة", "Opening Inventory"
                    If Send = True Then
                        ' An opening line adds the converted Total only. R is not included, unlike
                        ' purchases and sales.
                        Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + (Total * MSolM), Users_Digits)
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Total * MSolM), Users_Digits)
                        If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                            ' Opening quantities go to the FNum counters, not the NumIn counters.
                            ' They still count toward the now-quantities computed after the
                            ' Select.
                            Stock_A_FNum1 = Math.Round(Stock_A_FNum1 + Qty, Users_Digits)
                            Stock_B_FNum1 = Math.Round(Stock_B_FNum1 + Qty, Users_Digits)
                            If UPrice <> 0 Then
                                ' PurF12 records the opening unit cost. Pur02 is also overwritten,
                                ' so the opening cost becomes the latest cost.
                                PurF12 = MPur06
                                Pur02 = MPur06
                                If Pur03 <= MPur06 Then Pur03 = MPur06
                                ' The count here is the opening quantity only, in Type1 units:
                                ' FNum1 plus the row's FNum2 / NumType. Pur04 divides the whole
                                ' inbound value total by it.
                                R = Math.Round(Stock_A_FNum1 + Val(DS.Tables("Stock_A").Rows(0)("FNum2").ToString) / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                If R <> 0 Then
                                    Pur04 = Math.Round(Stock_A_Rased1 / R, Users_Digits)
                                Else
                                    Pur04 = 0
                                End If
                                If Pur05 >= MPur06 Or Pur05 = 0 Then Pur05 = MPur06
                                PurF22 = Math.Round(PurF12 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur12 = Math.Round(Pur02 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur13 = Math.Round(Pur03 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur14 = Math.Round(Pur04 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur15 = Math.Round(Pur05 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            End If
                        ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                            Stock_A_FNum2 = Math.Round(Stock_A_FNum2 + Qty, Users_Digits)
                            Stock_B_FNum2 = Math.Round(Stock_B_FNum2 + Qty, Users_Digits)
                            If UPrice <> 0 Then
                                ' This is the Type2 mirror of the opening block. The Type1 figures
                                ' PurF12 and Pur02 to Pur05 are rebuilt by multiplying by NumType.
                                PurF22 = MPur06
                                Pur12 = MPur06
                                If Pur13 <= MPur06 Then Pur13 = MPur06
                                ' The opening count is in Type2 units: FNum2 plus the row's FNum1
                                ' × NumType.
                                R = Math.Round(Stock_A_FNum2 + Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString) * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                If R <> 0 Then
                                    Pur14 = Math.Round(Stock_A_Rased1 / R, Users_Digits)
                                Else
                                    Pur14 = 0
                                End If
                                If Pur15 >= MPur06 Or Pur15 = 0 Then Pur15 = MPur06
                                PurF12 = Math.Round(PurF22 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur02 = Math.Round(Pur12 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur03 = Math.Round(Pur13 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur04 = Math.Round(Pur14 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                Pur05 = Math.Round(Pur15 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                            End If
                        End If
                    End If
                    ' The U opening counters move whether or not Send is True, like the other U
                    ' counters.
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_UFNum1 = Math.Round(Stock_A_UFNum1 + Qty, Users_Digits)
                        Stock_B_UFNum1 = Math.Round(Stock_B_UFNum1 + Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_UFNum2 = Math.Round(Stock_A_UFNum2 + Qty, Users_Digits)
                        Stock_B_UFNum2 = Math.Round(Stock_B_UFNum2 + Qty, Users_Digits)
                    End If
            End Select

            If Send = True Then
                ' SolRet is multiplied back by the factor, so the stored profit is in the item's
                ' money. A SolRet of 20 at factor 2 adds 40.
                Stock_A_SolRet = Stock_A_SolRet + (SolRet * MSolM)
                Stock_B_SolRet = Stock_B_SolRet + (SolRet * MSolM)
                ' Now-quantity = inbound + opening − outbound for each unit. Returned purchases
                ' lower the inbound part and returned sales lower the outbound part, so both are
                ' reflected here. With 10 in, 2 opening and 5 out, it is 7.
                Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If

            ' The U now-quantities are recomputed on every call, from the U counters only.
            Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
            Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
            ' UpDate_Stock_A_B receives the same code and key values that Open_Stock_B was given,
            ' so it works on the same Stock_B record.
            UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
            ' PassGo is True only when either Stock_A now-quantity is negative, the row's NoPec
            ' equals this exact text, and Users_Check(18) is true. When Send is False, the
            ' now-quantities were not recomputed, so the check uses their values as they stood
            ' before this call.
            If (Stock_A_NumNow1 < 0 Or Stock_A_NumNow2 < 0) And DS.Tables("Stock_A").Rows(0)("NoPec").ToString = "مخزنية" And Users_Check(18) Then
                PassGo = True
            Else
                PassGo = False
            End If
        End If
        ' DS is cleared whether or not a Stock_A row was found, so no rows from this call remain
        ' for the next one.
        DS.Clear()
    End Sub

End Module
