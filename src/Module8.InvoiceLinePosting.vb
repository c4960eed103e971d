' Posts one invoice line into an item's running stock figures. The item row is read from Stock_A
' into the shared DS data set, and the line's amounts are converted by a rate ratio between the
' invoice currency and the item currency. The invoice type then decides which incoming, outgoing,
' opening and price figures change in the MdlConnection fields. Read_Stock_A and Open_Stock_B are
' called before this arithmetic and UpDate_Stock_A_B after it. Counters with U in their name move
' for every line. The other counters, the price statistics and the profit handed back in SolRet
' move only when Send is True.
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports MySql.Data.MySqlClient

Partial Module Module8


    ''' <summary>
    ''' R is an extra charge added to the line Total, both in the unit cost and in the value totals.
    ''' Serial is a second quantity tracked beside Qty. SType multiplies the first price set into
    ''' the second. SolRet is written back to the caller as the line's profit. Stock, Mensure,
    ''' SColor and BPay are passed along with BCode to Open_Stock_B and UpDate_Stock_A_B.
    ''' </summary>
    Public Sub Add_Items_Balance11(ByVal NoInv As String, ByVal _
                               Money As String, ByVal SolM As Double, ByVal _
                               R As Double, ByVal Send As Boolean, ByVal BCode As String, ByVal _
                               Stock As String, ByVal Mensure As String, ByVal _
                               SColor As String, ByVal Serial As Double, ByVal _
                              SType As Double, ByVal Qty As Double, ByVal _
                                UPrice As Double, ByVal Total As Double, ByRef _
                                SolRet As Double, ByVal NumInv As Integer, _
                                ByVal SDate As Date, ByVal BPay As String)


        ' Any runtime error is passed to the caller, so no later step runs after a failed one.
        On Error GoTo 0
        ' Unit cost of the line including R, first in invoice currency and later converted by
        ' MSolM.
        Dim DT3 As Double
        ' Single quotes in the code are doubled so the value stays inside the SQL string literal.
        ' When no item matches, nothing is posted and only the DS.Clear at the end runs.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & _
                            Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        ' A nonzero row count counts as True. Only the first matching row is used from here on.
        If DS.Tables("Stock_A").Rows.Count Then
            Call Read_Stock_A()
            'READ STOCK_A
            MSolM = SolM
            ' The item's Number column and the same five key values used later by UpDate_Stock_A_B
            ' pick the store record.
            Call Open_Stock_B(DS.Tables("Stock_A").Rows(0)("Number").ToString, _
                                BCode, BPay, Stock, Mensure, SColor)

            ' Currencies are compared as strings.
            If DS.Tables("Stock_A").Rows(0)("Money").ToString <> _
                                    Money Then
                ' Runs ahead of the Stock_D query below, which filters on the same NumInv and the
                ' item's Money value.
                Add_Money_To_Stock_D(Money, SDate, NumInv, _
                                            DS.Tables("Stock_A").Rows(0)("Money").ToString, True)
                ' Looks for rows with an empty CodeB for the item's currency on this invoice. The
                ' first row's SolM becomes the item currency rate. If there is no such row, MSolM
                ' keeps the invoice rate.
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0)("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count Then
                    MSolM = CDbl(DS.Tables("Stock_D").Rows(0)("SolM").ToString)
                End If
                ' Empties the Stock_D table so its rows are not left in DS for the next read.
                DS.Tables("Stock_D").Clear()

            End If
            ' User setting 33 picks the direction of the ratio. Example: invoice rate 1 and item
            ' rate 3.75 give 1/3.75 = 0.26667 when the setting is on, and 3.75/1 = 3.75 when it is
            ' off.
            If Users_Check(33) = True Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If
            ' A zero Qty gives a zero unit cost instead of a division by zero. SolRet is reset on
            ' both paths, so the caller's value is lost whenever the item exists. It stays 0
            ' unless a sales or returned-sales branch sets it.
            If Qty <> 0 Then
                ' Example: Total 100, R 10 and Qty 4 give 27.5. With MSolM 2, the rounding below
                ' makes it 55.
                DT3 = (R + Total) / Qty
                SolRet = 0
            Else
                DT3 = 0
                SolRet = 0
            End If
            ' The charge and the unit cost are converted by the same ratio and rounded to the
            ' user's digit count.
            R = Math.Round(R * MSolM, _
                          MdlConnection.Users_Digits)
            DT3 = Math.Round(DT3 * MSolM, _
                     MdlConnection.Users_Digits)
            ' Each case lists the Arabic and English labels of the invoice types. Any other NoInv
            ' changes no counter, but the balance recalculation and the update below still run.
            Select Case NoInv
                Case "مشتريات", "إدخال", "إدخال أمانات", "Purchases", "Products In", "Secretariats In"
                    ' Only sent lines change the value totals, the counters without U and the
                    ' price figures.
                    If Send = True Then
                        ' Incoming value adds the converted Total plus the converted R, for both
                        ' the item (A) and the store (B) figures.
                        MdlConnection.Stock_A_Rased1 = Math.Round(MdlConnection.Stock_A_Rased1 + (Total * MSolM) + R, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_Rased1 = Math.Round(MdlConnection.Stock_B_Rased1 + (Total * MSolM) + R, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_A_NumIn1 = Math.Round(MdlConnection.Stock_A_NumIn1 + Qty, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_NumIn1 = Math.Round(MdlConnection.Stock_B_NumIn1 + Qty, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_A_NumIn2 = Math.Round(MdlConnection.Stock_A_NumIn2 + Serial, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_NumIn2 = Math.Round(MdlConnection.Stock_B_NumIn2 + Serial, _
                        MdlConnection.Users_Digits)
                        ' Lines with a zero unit price leave every purchase price figure as it
                        ' was.
                        If UPrice <> 0 Then
                            ' Pur03 keeps the highest unit cost seen, Pur02 the latest, and Pur01
                            ' the latest converted unit price.
                            If MdlConnection.Pur03 <= DT3 Then
                                MdlConnection.Pur03 = DT3
                            End If
                            MdlConnection.Pur02 = Math.Round(DT3, _
                            MdlConnection.Users_Digits)
                            MdlConnection.Pur01 = Math.Round(UPrice * MSolM, _
                            MdlConnection.Users_Digits)


                            ' R is reused as the divisor. It is the updated incoming quantity plus
                            ' the FNum1 column of the loaded Stock_A row, not the Stock_A_FNum1
                            ' field. Example: Rased1 550 over 10 units in and 0 opening gives an
                            ' average Pur04 of 55.
                            R = Math.Round(MdlConnection.Stock_A_NumIn1 + Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString), _
                            MdlConnection.Users_Digits)

                            If R <> 0 Then
                                MdlConnection.Pur04 = Math.Round(MdlConnection.Stock_A_Rased1 / R, MdlConnection.Users_Digits)
                            Else : MdlConnection.Pur04 = 0
                            End If


                            ' Pur05 keeps the lowest unit cost. Zero counts as not yet set, so the
                            ' first priced line always fills it.
                            If MdlConnection.Pur05 >= DT3 Or MdlConnection.Pur05 = 0 Then
                                MdlConnection.Pur05 = DT3
                            End If

                            ' Pur11 to Pur15 are Pur01 to Pur05 scaled by SType.
                            MdlConnection.Pur11 = Math.Round(MdlConnection.Pur01 * SType, MdlConnection.Users_Digits)
                            MdlConnection.Pur12 = Math.Round(MdlConnection.Pur02 * SType, MdlConnection.Users_Digits)
                            MdlConnection.Pur13 = Math.Round(MdlConnection.Pur03 * SType, MdlConnection.Users_Digits)
                            MdlConnection.Pur14 = Math.Round(MdlConnection.Pur04 * SType, MdlConnection.Users_Digits)
                            MdlConnection.Pur15 = Math.Round(MdlConnection.Pur05 * SType, MdlConnection.Users_Digits)

                        End If
                    End If
                    ' The U counters move whether or not the line is sent.
                    MdlConnection.Stock_A_UNumIn1 = Math.Round(MdlConnection.Stock_A_UNumIn1 + Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UNumIn1 = Math.Round(MdlConnection.Stock_B_UNumIn1 + Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_A_UNumIn2 = Math.Round(MdlConnection.Stock_A_UNumIn2 + Serial, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UNumIn2 = Math.Round(MdlConnection.Stock_B_UNumIn2 + Serial, _
                        MdlConnection.Users_Digits)

                ' Outgoing invoice types.
                Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                    If Send = True Then


                        ' Outgoing value also includes the converted R.
                        MdlConnection.Stock_A_Rased2 = Math.Round(MdlConnection.Stock_A_Rased2 + (Total * MSolM) + R, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_Rased2 = Math.Round(MdlConnection.Stock_B_Rased2 + (Total * MSolM) + R, _
                    MdlConnection.Users_Digits)
                        MdlConnection.Stock_A_NumOut1 = Math.Round(MdlConnection.Stock_A_NumOut1 + Qty, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_B_NumOut1 = Math.Round(MdlConnection.Stock_B_NumOut1 + Qty, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_A_NumOut2 = Math.Round(MdlConnection.Stock_A_NumOut2 + Serial, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_NumOut2 = Math.Round(MdlConnection.Stock_B_NumOut2 + Serial, _
                        MdlConnection.Users_Digits)

                        ' LSale1 is the latest converted sale price, OSale1 the highest and WSale1
                        ' the lowest, with zero meaning not yet set. The comparisons use the
                        ' unrounded UPrice*MSolM.
                        If UPrice <> 0 Then
                            MdlConnection.LSale1 = Math.Round(UPrice * MSolM, _
                        MdlConnection.Users_Digits)
                            If MdlConnection.OSale1 <= UPrice * MSolM Then
                                MdlConnection.OSale1 = Math.Round(UPrice * MSolM, _
                            MdlConnection.Users_Digits)
                            End If
                            If MdlConnection.WSale1 >= UPrice * MSolM Or MdlConnection.WSale1 = 0 Then
                                MdlConnection.WSale1 = Math.Round(UPrice * MSolM, _
                            MdlConnection.Users_Digits)
                            End If
                            ' Average sale price is the outgoing value over the outgoing quantity.
                            ' A zero quantity gives 0.
                            R = MdlConnection.Stock_A_NumOut1
                            If R <> 0 Then
                                MdlConnection.ASale1 = Math.Round(MdlConnection.Stock_A_Rased2 / R, _
                        MdlConnection.Users_Digits)
                            Else : MdlConnection.ASale1 = 0
                            End If


                            ' Second sale price set, scaled by SType.
                            MdlConnection.LSale2 = Math.Round(MdlConnection.LSale1 * SType, _
                        MdlConnection.Users_Digits)
                            MdlConnection.OSale2 = Math.Round(MdlConnection.OSale1 * SType, _
                        MdlConnection.Users_Digits)
                            MdlConnection.WSale2 = Math.Round(MdlConnection.WSale1 * SType, _
                        MdlConnection.Users_Digits)
                            MdlConnection.ASale2 = Math.Round(MdlConnection.ASale1 * SType, _
                        MdlConnection.Users_Digits)
                        End If
                        ' Lines of type Secretariats Out get no profit figure, so SolRet stays 0
                        ' for them.
                        If NoInv <> "إخراج أمانات" And NoInv <> "Secretariats Out" Then
                            ' NoTK picks the cost figure: its five values use Pur02, Pur03, Pur04,
                            ' Pur05 and Pur06 in turn. An unmatched value leaves SolRet at 0.
                            ' Example: DT3 12, Pur02 9, Qty 5 and MSolM 1 give (12-9)*5/1 = 15.
                            If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then

                                SolRet = Math.Round((DT3 - MdlConnection.Pur02) * Qty / MSolM, _
                               MdlConnection.Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then

                                SolRet = Math.Round((DT3 - MdlConnection.Pur03) * Qty / MSolM, _
                               MdlConnection.Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then

                                SolRet = Math.Round((DT3 - MdlConnection.Pur04) * Qty / MSolM, _
                               MdlConnection.Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then

                                SolRet = Math.Round((DT3 - MdlConnection.Pur05) * Qty / MSolM, _
                               MdlConnection.Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then

                                SolRet = Math.Round((DT3 - MdlConnection.Pur06) * Qty / MSolM, _
                               MdlConnection.Users_Digits)
                            End If
                        End If

                    End If

                    ' Outgoing U counters move whether or not the line is sent.
                    MdlConnection.Stock_A_UNumOut1 = Math.Round(MdlConnection.Stock_A_UNumOut1 + Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UNumOut1 = Math.Round(MdlConnection.Stock_B_UNumOut1 + Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_A_UNumOut2 = Math.Round(MdlConnection.Stock_A_UNumOut2 + Serial, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UNumOut2 = Math.Round(MdlConnection.Stock_B_UNumOut2 + Serial, _
                        MdlConnection.Users_Digits)
                ' Returned purchases reverse the incoming value and quantities. The purchase price
                ' statistics are not touched.
                Case "مر.مشتريات", "Returned Purchases"
                    If Send = True Then

                        MdlConnection.Stock_A_Rased1 = Math.Round(MdlConnection.Stock_A_Rased1 - (Total * MSolM) - R, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_B_Rased1 = Math.Round(MdlConnection.Stock_B_Rased1 - (Total * MSolM) - R, _
                        MdlConnection.Users_Digits)


                        MdlConnection.Stock_A_NumIn1 = Math.Round(MdlConnection.Stock_A_NumIn1 - Qty, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_B_NumIn1 = Math.Round(MdlConnection.Stock_B_NumIn1 - Qty, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_A_NumIn2 = Math.Round(MdlConnection.Stock_A_NumIn2 - Serial, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_NumIn2 = Math.Round(MdlConnection.Stock_B_NumIn2 - Serial, _
                        MdlConnection.Users_Digits)


                    End If
                    MdlConnection.Stock_A_UNumIn1 = Math.Round(MdlConnection.Stock_A_UNumIn1 - Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UNumIn1 = Math.Round(MdlConnection.Stock_B_UNumIn1 - Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_A_UNumIn2 = Math.Round(MdlConnection.Stock_A_UNumIn2 - Serial, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UNumIn2 = Math.Round(MdlConnection.Stock_B_UNumIn2 - Serial, _
                        MdlConnection.Users_Digits)

                ' Returned sales reverse the outgoing totals. The sale price statistics are not
                ' recalculated.
                Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                    If Send = True Then

                        MdlConnection.Stock_A_Rased2 = Math.Round(MdlConnection.Stock_A_Rased2 - (Total * MSolM) - R, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_Rased2 = Math.Round(MdlConnection.Stock_B_Rased2 - (Total * MSolM) - R, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_A_NumOut1 = Math.Round(MdlConnection.Stock_A_NumOut1 - Qty, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_B_NumOut1 = Math.Round(MdlConnection.Stock_B_NumOut1 - Qty, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_A_NumOut2 = Math.Round(MdlConnection.Stock_A_NumOut2 - Serial, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_NumOut2 = Math.Round(MdlConnection.Stock_B_NumOut2 - Serial, _
                        MdlConnection.Users_Digits)

                        ' Profit is negated with no UPrice or Secretariats check. With the numbers
                        ' of the sales example it gives -15.
                        If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then

                            SolRet = -(Math.Round((DT3 - MdlConnection.Pur02) * Qty / MSolM, _
                           MdlConnection.Users_Digits))
                        ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then

                            SolRet = -(Math.Round((DT3 - MdlConnection.Pur03) * Qty / MSolM, _
                           MdlConnection.Users_Digits))
                        ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then

                            SolRet = -(Math.Round((DT3 - MdlConnection.Pur04) * Qty / MSolM, _
                           MdlConnection.Users_Digits))
                        ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then

                            SolRet = -(Math.Round((DT3 - MdlConnection.Pur05) * Qty / MSolM, _
                           MdlConnection.Users_Digits))
                        ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then

                            SolRet = -(Math.Round((DT3 - MdlConnection.Pur06) * Qty / MSolM, _
                           MdlConnection.Users_Digits))
                        End If


                    End If

                    ' U counters are reduced whether or not the line is sent.
                    MdlConnection.Stock_A_UNumOut1 = Math.Round(MdlConnection.Stock_A_UNumOut1 - Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UNumOut1 = Math.Round(MdlConnection.Stock_B_UNumOut1 - Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_A_UNumOut2 = Math.Round(MdlConnection.Stock_A_UNumOut2 - Serial, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UNumOut2 = Math.Round(MdlConnection.Stock_B_UNumOut2 - Serial, _
                        MdlConnection.Users_Digits)

                ' Opening inventory adds the converted Total to Rased1 without R, and adds the
                ' quantities to FNum rather than NumIn.
                Case "أول المدة", "Opening Inventory"
                    If Send = True Then

                        MdlConnection.Stock_A_Rased1 = Math.Round(MdlConnection.Stock_A_Rased1 + (Total * MSolM), _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_B_Rased1 = Math.Round(MdlConnection.Stock_B_Rased1 + (Total * MSolM), _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_A_FNum1 = Math.Round(MdlConnection.Stock_A_FNum1 + Qty, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_FNum1 = Math.Round(MdlConnection.Stock_B_FNum1 + Qty, _
                        MdlConnection.Users_Digits)

                        MdlConnection.Stock_A_FNum2 = Math.Round(MdlConnection.Stock_A_FNum2 + Serial, _
                        MdlConnection.Users_Digits)
                        MdlConnection.Stock_B_FNum2 = Math.Round(MdlConnection.Stock_B_FNum2 + Serial, _
                        MdlConnection.Users_Digits)

                        ' The opening unit cost becomes both PurF12 and the latest cost Pur02, and
                        ' it also updates the highest and lowest costs.
                        If UPrice <> 0 Then

                            MdlConnection.PurF12 = DT3
                            MdlConnection.Pur02 = DT3
                            If MdlConnection.Pur03 <= DT3 Then
                                MdlConnection.Pur03 = DT3
                            End If
                            ' The average here divides Rased1 by the opening quantity field alone.
                            ' Example: Rased1 200 over FNum1 8 gives 25.
                            R = MdlConnection.Stock_A_FNum1

                            If R <> 0 Then
                                MdlConnection.Pur04 = Math.Round(MdlConnection.Stock_A_Rased1 / R, _
                                MdlConnection.Users_Digits)
                            Else : MdlConnection.Pur04 = 0
                            End If


                            If MdlConnection.Pur05 >= DT3 Or MdlConnection.Pur05 = 0 Then
                                MdlConnection.Pur05 = DT3
                            End If
                            ' PurF22 and Pur12 to Pur15 are the cost figures scaled by SType.
                            MdlConnection.PurF22 = Math.Round(MdlConnection.PurF12 * SType, _
                            MdlConnection.Users_Digits)
                            MdlConnection.Pur12 = Math.Round(MdlConnection.Pur02 * SType, _
                            MdlConnection.Users_Digits)
                            MdlConnection.Pur13 = Math.Round(MdlConnection.Pur03 * SType, _
                            MdlConnection.Users_Digits)
                            MdlConnection.Pur14 = Math.Round(MdlConnection.Pur04 * SType, _
                            MdlConnection.Users_Digits)
                            MdlConnection.Pur15 = Math.Round(MdlConnection.Pur05 * SType, _
                            MdlConnection.Users_Digits)
                        End If


                    End If
                    ' Opening U counters move whether or not the line is sent.
                    MdlConnection.Stock_A_UFNum1 = Math.Round(MdlConnection.Stock_A_UFNum1 + Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UFNum1 = Math.Round(MdlConnection.Stock_B_UFNum1 + Qty, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_A_UFNum2 = Math.Round(MdlConnection.Stock_A_UFNum2 + Serial, _
                        MdlConnection.Users_Digits)
                    MdlConnection.Stock_B_UFNum2 = Math.Round(MdlConnection.Stock_B_UFNum2 + Serial, _
                        MdlConnection.Users_Digits)

            End Select
            ' Multiplying by MSolM undoes the division done when SolRet was computed. Example:
            ' (DT3 - cost)*Qty = 30 with MSolM 2 returns 15 and adds 30. No rounding is applied to
            ' this sum.
            If Send = True Then


                MdlConnection.Stock_A_SolRet = MdlConnection.Stock_A_SolRet + (SolRet * MSolM)
                MdlConnection.Stock_B_SolRet = MdlConnection.Stock_B_SolRet + (SolRet * MSolM)

                ' On-hand quantity is incoming plus opening minus outgoing, for both quantities
                ' and both record sets. It is recomputed only for sent lines.
                MdlConnection.Stock_A_NumNow1 = Math.Round(MdlConnection.Stock_A_NumIn1 + MdlConnection.Stock_A_FNum1 - MdlConnection.Stock_A_NumOut1, _
                MdlConnection.Users_Digits)
                MdlConnection.Stock_A_NumNow2 = Math.Round(MdlConnection.Stock_A_NumIn2 + MdlConnection.Stock_A_FNum2 - MdlConnection.Stock_A_NumOut2, _
                       MdlConnection.Users_Digits)

                MdlConnection.Stock_B_NumNow1 = Math.Round(MdlConnection.Stock_B_NumIn1 + MdlConnection.Stock_B_FNum1 - MdlConnection.Stock_B_NumOut1, _
                MdlConnection.Users_Digits)
                MdlConnection.Stock_B_NumNow2 = Math.Round(MdlConnection.Stock_B_NumIn2 + MdlConnection.Stock_B_FNum2 - MdlConnection.Stock_B_NumOut2, _
                       MdlConnection.Users_Digits)


            End If
            ' The U balances are recomputed for every line whose item was found.
            MdlConnection.Stock_A_UNumNow1 = Math.Round(MdlConnection.Stock_A_UNumIn1 + MdlConnection.Stock_A_UFNum1 - MdlConnection.Stock_A_UNumOut1, _
                MdlConnection.Users_Digits)
            MdlConnection.Stock_A_UNumNow2 = Math.Round(MdlConnection.Stock_A_UNumIn2 + MdlConnection.Stock_A_UFNum2 - MdlConnection.Stock_A_UNumOut2, _
                       MdlConnection.Users_Digits)

            MdlConnection.Stock_B_UNumNow1 = Math.Round(MdlConnection.Stock_B_UNumIn1 + MdlConnection.Stock_B_UFNum1 - MdlConnection.Stock_B_UNumOut1, _
            MdlConnection.Users_Digits)
            MdlConnection.Stock_B_UNumNow2 = Math.Round(MdlConnection.Stock_B_UNumIn2 + MdlConnection.Stock_B_UFNum2 - MdlConnection.Stock_B_UNumOut2, _
                       MdlConnection.Users_Digits)

            ' Called only after every counter above is final, with the same key values given to
            ' Open_Stock_B.
            Call UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)

            ' PassGo is True when either on-hand quantity is negative, the item's NoPec column
            ' equals the stock-item label, and user setting 18 is on. For unsent lines, NumNow
            ' holds whatever value it had before this call.
            If (MdlConnection.Stock_A_NumNow1 < 0 Or MdlConnection.Stock_A_NumNow2 < 0) And DS.Tables("Stock_A").Rows(0)("NoPec").ToString = "مخزنية" And Users_Check(18) = True Then
                MdlConnection.PassGo = True
            Else
                MdlConnection.PassGo = False
            End If

        End If
        ' Runs even when the item was not found, and empties every table in DS.
        DS.Clear()

    End Sub


End Module
