Partial Module Module4
    ''' <summary>
    ''' TTotal is ByRef: the kit path resets it and hands back the sum of the component line totals,
    ''' while the other two paths only read it (a whole line amount for a single item, a per-unit
    ''' amount for an assembled item). SolM is ByVal, so reusing it as a quantity in the assembly
    ''' path never reaches the caller.
    ''' </summary>
    Public Sub Add_Items_Gather(ByVal NumRec As Integer, ByVal NoInv As String, ByVal Money As String, ByVal SolM As Double, ByVal Send As Boolean, ByVal NumCode As Integer, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal Gather As Boolean, ByRef TTotal As Double, ByVal Ok As Boolean, ByVal SDate As Date, ByVal BPay As String)
        '   لتخزين الحساب في الفاتورة
        ' Any runtime error is passed to the caller, so no later step runs after a failed one.
        On Error GoTo 0
        Dim CurrentID As String, PriceN, TQty As Double, I As Integer
        Dim UPrice, Total, TNPrice As Double
        If Gather = False And Ok = True Then
            ' Kit path: the kit's own Stock_A row is loaded only to capture its name; NumCode is
            ' joined into the SQL as a number, so it is not quoted.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            ' Component rows with NumCode 0 are left out, so only rows pointing at an item are
            ' expanded; each row carries its own per-kit Qty, Type, TPrice, Mensure and Color.
            Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumCode & " And [NumCode] <> 0", "Stock_C", DS)
            ' The kit's name goes into the Note column of every component line. The query must
            ' return a row here, because Rows(0) on an empty table raises an error that goes to
            ' the caller.
            CurrentID = DS.Tables("Stock_A").Rows(0)("NameA").ToString
            ' TTotal restarts at zero and becomes the sum of the rounded component line totals,
            ' returned to the caller through ByRef.
            TTotal = 0
            ' Rows(0) inside the loop is meant to be the component just loaded; the table is
            ' emptied here and at the end of each pass so no earlier row sits ahead of it.
            DS.Tables("Stock_A").Clear()
            ' With no component rows nothing is inserted or posted and TTotal stays 0.
            For I = 0 To DS.Tables("Stock_C").Rows.Count - 1
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & DS.Tables("Stock_C").Rows(I)("NumCode").ToString, "Stock_A", DS)
                ' A component whose item number has no Stock_A row is skipped completely: no
                ' detail line, no counter change, and NumP is not advanced.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    Read_Stock_A()
                    ' MSolM starts as the invoice rate and is replaced below only when the item is
                    ' kept in a different currency.
                    MSolM = SolM
                    Open_Stock_B(DS.Tables("Stock_A").Rows(0)("Number").ToString, DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, DS.Tables("Stock_C").Rows(I)("Mensure").ToString, DS.Tables("Stock_C").Rows(I)("Color").ToString)
                    '   تعديل المجموعة أو الحسابات
                    If (DS.Tables("Stock_A").Rows(0)("Money").ToString <> Money) Then
                        ' When the item's currency differs from the invoice currency, a rate row
                        ' for the item's currency is recorded against invoice NumRec and then read
                        ' back from Stock_D (rows with an empty CodeB) to get that currency's
                        ' rate; if none is found MSolM keeps the invoice rate.
                        Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0)("Money").ToString, True)
                        Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0)("Money").ToString, "'", "''") & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                        If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0)("SolM").ToString
                        DS.Tables("Stock_D").Clear()
                    End If

                    ' Turns the two rates into one conversion factor, with user option 33 choosing
                    ' the direction. Example: invoice rate 1 and item rate 3.75 give 1 / 3.75 =
                    ' 0.26667 with the option on, or 3.75 with it off; when both currencies match
                    ' the factor is 1.
                    If Users_Check(33) Then MSolM = Math.Round(SolM / MSolM, 5) Else MSolM = Math.Round(MSolM / SolM, 5)
                    ' Only the kit path sets t_NumInv, and it does so before each Get_Price call.
                    t_NumInv = NumRec
                    '   السعر يجب أن يكون باللعملة الإفتراضية
                    PriceN = Get_Price(DS.Tables("Stock_A").Rows(0)("Code").ToString, DS.Tables("Stock_C").Rows(I)("Type").ToString, DS.Tables("Stock_C").Rows(I)("TPrice").ToString, SolM, Money, False)
                    ' Component quantity scales with the kit quantity: 2 per kit and Qty 3 give
                    ' TQty 6. Val turns a non-numeric Qty text into 0.
                    TQty = Math.Round(Val((DS.Tables("Stock_C").Rows(I)("Qty").ToString)) * Qty, Users_Digits)
                    ' Line amount at the computed price, e.g. price 5 × 6 = 30; TTotal grows by
                    ' this already rounded amount, so rounding happens per line before summing.
                    UPrice = Math.Round(PriceN * TQty, Users_Digits)
                    TTotal = Math.Round(TTotal + UPrice, Users_Digits)
                    ' Each component becomes one Stock_G line under invoice NumRec with sequence
                    ' number NumP, today's date in both date columns, the component's unit and
                    ' color, TypeE 'X', and zero discount, VAT and returned amounts; Gather is
                    ' stored as false. Text values have single quotes doubled before going into
                    ' the SQL.
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                        NumRec & ", " & NumP & ", '" & Replace(Stock, "'", "''") & "', '" & Replace(DS.Tables("Stock_A").Rows(0)("SGroup").ToString, "'", "''") & "', " &
                        DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Replace(DS.Tables("Stock_A").Rows(0)("Code").ToString, "'", "''") & "', '" &
                        Replace(DS.Tables("Stock_A").Rows(0)("NameA").ToString, "'", "''") & "', '', '', '" & Replace(CurrentID, "'", "''") & "', '" &
                        Replace(DS.Tables("Stock_C").Rows(I)("Mensure").ToString, "'", "''") & "', '" & Replace(DS.Tables("Stock_C").Rows(I)("Color").ToString, "'", "''") & "', '" &
                        Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '" & Replace(DS.Tables("Stock_C").Rows(I)("Type").ToString, "'", "''") & "', 'X', 0, 0, " &
                        TQty & ", " & PriceN & ", " & UPrice & ", 0, 0, " & Change_To_String(False))
                    ' Only the listed outgoing and returned invoice types change counters; any
                    ' other NoInv still gets its line inserted and its on-hand figures recomputed,
                    ' with no counter moved.
                    Select Case NoInv
                        Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                            ' Send gates the posted balance and quantity counters; the U-prefixed
                            ' counters further down change whether or not Send is set.
                            If Send Then
                                'حركة_رصيد
                                Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + UPrice * MSolM, Users_Digits)
                                Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + UPrice * MSolM, Users_Digits)
                                'عدد_المخرجات
                                If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = DS.Tables("Stock_C").Rows(I)("Type").ToString) Then
                                    ' Reached when the component's unit equals the item's Type1. A
                                    ' unit matching neither Type1 nor Type2 leaves every quantity
                                    ' counter unchanged while the balance still moves.
                                    Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + TQty, Users_Digits)
                                    Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + TQty, Users_Digits)
                                ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = DS.Tables("Stock_C").Rows(I)("Type").ToString) Then
                                    ' Second-unit counts are kept apart from first-unit counts;
                                    ' nothing here converts one into the other.
                                    Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + TQty, Users_Digits)
                                    Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + TQty, Users_Digits)
                                End If
                            End If
                            '   غير المرتبطة وحدات
                            If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = DS.Tables("Stock_C").Rows(I)("Type").ToString) Then
                                ' Same Type1/Type2 choice as above, applied to the U counters
                                ' regardless of Send.
                                Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + TQty, Users_Digits)
                                Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + TQty, Users_Digits)
                            ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = DS.Tables("Stock_C").Rows(I)("Type").ToString) Then
                                Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + TQty, Users_Digits)
                                Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + TQty, Users_Digits)
                            End If
                            '   أمر مرتجع.مبيعات
                        Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                            ' Returns mirror the sale branch with subtraction, so a posted return
                            ' reverses a posted sale's balance and out counts.
                            If Send Then
                                'حركة_رصيد
                                Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - UPrice * MSolM, Users_Digits)
                                Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - UPrice * MSolM, Users_Digits)
                                'عدد_المدخرات
                                If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = DS.Tables("Stock_C").Rows(I)("Type").ToString) Then
                                    Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - TQty, Users_Digits)
                                    Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - TQty, Users_Digits)
                                ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = DS.Tables("Stock_C").Rows(I)("Type").ToString) Then
                                    Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - TQty, Users_Digits)
                                    Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - TQty, Users_Digits)
                                End If
                            End If
                            '   غير المرتبطة وحدات
                            If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = DS.Tables("Stock_C").Rows(I)("Type").ToString) Then
                                Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - TQty, Users_Digits)
                                Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - TQty, Users_Digits)
                            ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = DS.Tables("Stock_C").Rows(I)("Type").ToString) Then
                                Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - TQty, Users_Digits)
                                Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - TQty, Users_Digits)
                            End If

                    End Select
                    ' Set Off
                    If Send Then
                        ' On-hand per unit equals inputs plus FNum minus outputs, e.g. 20 + 2 − 6
                        ' = 16; recomputed only under Send because only then did the posted
                        ' counters change.
                        Stock_A_NumNow1 = Math.Round((Stock_A_NumIn1 + Stock_A_FNum1) - Stock_A_NumOut1, Users_Digits)
                        Stock_A_NumNow2 = Math.Round((Stock_A_NumIn2 + Stock_A_FNum2) - Stock_A_NumOut2, Users_Digits)
                        Stock_B_NumNow1 = Math.Round((Stock_B_NumIn1 + Stock_B_FNum1) - Stock_B_NumOut1, Users_Digits)
                        Stock_B_NumNow2 = Math.Round((Stock_B_NumIn2 + Stock_B_FNum2) - Stock_B_NumOut2, Users_Digits)
                    End If
                    ' The U on-hand figures are recomputed on every pass, matching the U counters
                    ' that change regardless of Send.
                    Stock_A_UNumNow1 = Math.Round((Stock_A_UNumIn1 + Stock_A_UFNum1) - Stock_A_UNumOut1, Users_Digits)
                    Stock_A_UNumNow2 = Math.Round((Stock_A_UNumIn2 + Stock_A_UFNum2) - Stock_A_UNumOut2, Users_Digits)
                    Stock_B_UNumNow1 = Math.Round((Stock_B_UNumIn1 + Stock_B_UFNum1) - Stock_B_UNumOut1, Users_Digits)
                    Stock_B_UNumNow2 = Math.Round((Stock_B_UNumIn2 + Stock_B_UFNum2) - Stock_B_UNumOut2, Users_Digits)

                    ' Writes the adjusted counters back for this component's code, store, unit and
                    ' color; it must come after the recomputation so the on-hand values written
                    ' are current.
                    UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, DS.Tables("Stock_C").Rows(I)("Mensure").ToString, DS.Tables("Stock_C").Rows(I)("Color").ToString)
                    ' NumP advances only after a line is inserted, so the inserted lines get
                    ' consecutive numbers even when components are skipped.
                    NumP += 1
                End If
                ' Emptying both tables keeps the next component's Rows(0) from reading this
                ' component's rows.
                DS.Tables("Stock_A").Clear()
                If DS.Tables.Contains("Stock_B") Then DS.Tables("Stock_B").Clear()
            Next I
        ElseIf Gather = False And Ok = False Then
            ' Single-item path: no detail line is inserted; the caller's Mensure, SColor, SType
            ' and Qty describe the line, and TTotal is its amount.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            ' If NumCode has no Stock_A row nothing is posted and the tables are simply cleared.
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Read_Stock_A()
                MSolM = SolM
                ' Here NumCode itself is passed as the item number, and the caller's unit and
                ' color pick the Stock_B record.
                Open_Stock_B(NumCode, DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, Mensure, SColor)
                '   تعديل المجموعة أو الحسابات
                If (DS.Tables("Stock_A").Rows(0)("Money").ToString <> Money) Then
                    Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0)("Money").ToString, True)
                    Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0)("Money").ToString, "'", "''") & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                    If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0)("SolM").ToString
                    DS.Tables("Stock_D").Clear()
                End If

                If Users_Check(33) Then MSolM = Math.Round(SolM / MSolM, 5) Else MSolM = Math.Round(MSolM / SolM, 5)
                Select Case NoInv
                    Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                        If Send Then
                            'حركة_رصيد
                            Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + TTotal * MSolM, Users_Digits)
                            Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + TTotal * MSolM, Users_Digits)
                            'عدد_المخرجات
                            If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType) Then
                                ' Qty is added as given, in the unit named by SType, with no
                                ' conversion between units.
                                Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + Qty, Users_Digits)
                                Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + Qty, Users_Digits)
                            ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType) Then
                                Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + Qty, Users_Digits)
                                Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + Qty, Users_Digits)
                            End If
                        End If
                        '   غير المرتبطة وحدات
                        If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType) Then
                            Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + Qty, Users_Digits)
                            Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + Qty, Users_Digits)
                        ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType) Then
                            Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + Qty, Users_Digits)
                            Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + Qty, Users_Digits)
                        End If
                        '   أمر مرتجع.مبيعات
                    Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                        ' Mirrors the sale branch with subtraction, using the same TTotal and Qty.
                        If Send Then
                            'حركة_رصيد
                            Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - TTotal * MSolM, Users_Digits)
                            Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - TTotal * MSolM, Users_Digits)
                            'عدد_المدخرات
                            If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType) Then
                                Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - Qty, Users_Digits)
                                Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - Qty, Users_Digits)
                            ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType) Then
                                Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - Qty, Users_Digits)
                                Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - Qty, Users_Digits)
                            End If
                        End If
                        '   غير المرتبطة وحدات
                        If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType) Then
                            Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - Qty, Users_Digits)
                            Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - Qty, Users_Digits)
                        ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType) Then
                            Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - Qty, Users_Digits)
                            Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - Qty, Users_Digits)
                        End If
                End Select
                ' SET OFF
                If Send Then
                    Stock_A_NumNow1 = Math.Round((Stock_A_NumIn1 + Stock_A_FNum1) - Stock_A_NumOut1, Users_Digits)
                    Stock_A_NumNow2 = Math.Round((Stock_A_NumIn2 + Stock_A_FNum2) - Stock_A_NumOut2, Users_Digits)
                    Stock_B_NumNow1 = Math.Round((Stock_B_NumIn1 + Stock_B_FNum1) - Stock_B_NumOut1, Users_Digits)
                    Stock_B_NumNow2 = Math.Round((Stock_B_NumIn2 + Stock_B_FNum2) - Stock_B_NumOut2, Users_Digits)
                End If
                Stock_A_UNumNow1 = Math.Round((Stock_A_UNumIn1 + Stock_A_UFNum1) - Stock_A_UNumOut1, Users_Digits)
                Stock_A_UNumNow2 = Math.Round((Stock_A_UNumIn2 + Stock_A_UFNum2) - Stock_A_UNumOut2, Users_Digits)
                Stock_B_UNumNow1 = Math.Round((Stock_B_UNumIn1 + Stock_B_UFNum1) - Stock_B_UNumOut1, Users_Digits)
                Stock_B_UNumNow2 = Math.Round((Stock_B_UNumIn2 + Stock_B_UFNum2) - Stock_B_UNumOut2, Users_Digits)
                ' Writes back after the on-hand recomputation, for the caller's unit and color.
                UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, Mensure, SColor)

            End If
            DS.Tables("Stock_A").Clear()
            If DS.Tables.Contains("Stock_B") Then DS.Tables("Stock_B").Clear()

        ElseIf Gather = True Then
            ' Assembly path: the item itself is received, so sale-type invoices raise input
            ' counters and Rased1 and a return lowers them.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Read_Stock_A()
                MSolM = SolM
                Open_Stock_B(DS.Tables("Stock_A").Rows(0)("Number").ToString, DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, Mensure, SColor)
                '   تعديل المجموعة أو الحسابات
                If (DS.Tables("Stock_A").Rows(0)("Money").ToString <> Money) Then
                    Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0)("Money").ToString, True)
                    Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0)("Money").ToString, "'", "''") & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                    If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0)("SolM").ToString
                    DS.Tables("Stock_D").Clear()
                End If

                If Users_Check(33) Then MSolM = Math.Round(SolM / MSolM, 5) Else MSolM = Math.Round(MSolM / SolM, 5)
                ' TTotal is a per-unit amount here: TNPrice is that price converted with MSolM and
                ' Total is the line amount. Example: TTotal 20, factor 1.5, Qty 4 give TNPrice 30
                ' and Total 80, and Rased1 then grows by 80 × 1.5 = 120.
                TNPrice = Math.Round(TTotal * MSolM, Users_Digits)
                Total = Math.Round(TTotal * Qty, Users_Digits)
                Select Case NoInv
                    Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                        If Send Then
                            'حركة_رصيد
                            Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + Total * MSolM, Users_Digits)
                            Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Total * MSolM, Users_Digits)
                            'عدد_المدخلات
                            If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType) Then
                                Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, Users_Digits)
                                Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                                ' Purchase price figures change only on a posted line with a
                                ' nonzero price, so a free line never becomes the last or lowest
                                ' price.
                                If TNPrice <> 0 Then
                                    ' Pur01 and Pur02 both take the latest price, while Pur03
                                    ' keeps the highest price seen so far.
                                    Pur01 = TNPrice
                                    Pur02 = TNPrice
                                    If Pur03 <= TNPrice Then Pur03 = TNPrice
                                    ' SolM is reused as total stock in first units: posted inputs
                                    ' plus the row's FNum1, plus the row's NumIn2 and FNum2
                                    ' divided by NumType. Example: 10 + 2 + 24/12 + 0/12 = 14.
                                    ' MSolM was fixed earlier, so this reuse does not change the
                                    ' conversion.
                                    SolM = Math.Round(Stock_A_NumIn1 + Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString) + (Val(DS.Tables("Stock_A").Rows(0)("NumIn2").ToString) / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)) + (Val(DS.Tables("Stock_A").Rows(0)("FNum2").ToString) / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), Users_Digits)
                                    ' Pur04 is the average cost, the balance over that total, e.g.
                                    ' 168 / 14 = 12; zero stock gives 0 instead of dividing.
                                    If SolM <> 0 Then Pur04 = Math.Round(Stock_A_Rased1 / SolM, Users_Digits) Else Pur04 = 0
                                    ' Pur05 keeps the lowest price, with 0 treated as not yet set,
                                    ' so the first nonzero price always fills it.
                                    If Pur05 >= TNPrice Or Pur05 = 0 Then Pur05 = TNPrice
                                    ' Second-unit prices are the first-unit prices divided by
                                    ' NumType, e.g. 24 / 12 = 2.
                                    Pur11 = Math.Round(Pur01 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                    Pur12 = Math.Round(Pur02 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                    Pur13 = Math.Round(Pur03 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                    Pur14 = Math.Round(Pur04 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                    Pur15 = Math.Round(Pur05 / Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                End If
                            ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType) Then
                                ' Mirror of the first-unit case: the received price is a
                                ' second-unit price and first-unit prices are derived from it.
                                Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + Qty, Users_Digits)
                                Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Qty, Users_Digits)
                                If TNPrice <> 0 Then
                                    Pur11 = TNPrice
                                    Pur12 = TNPrice
                                    If Pur13 <= TNPrice Then Pur13 = TNPrice
                                    ' Total stock counted in second units: inputs plus FNum2, plus
                                    ' the row's NumIn1 and FNum1 multiplied by NumType, e.g. 24 +
                                    ' 0 + 10×12 + 2×12 = 168.
                                    SolM = Math.Round(Stock_A_NumIn2 + Val(DS.Tables("Stock_A").Rows(0)("FNum2").ToString) + (Val(DS.Tables("Stock_A").Rows(0)("NumIn1").ToString) * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)) + (Val(DS.Tables("Stock_A").Rows(0)("FNum1").ToString) * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString)), Users_Digits)
                                    If SolM <> 0 Then Pur14 = Math.Round(Stock_A_Rased1 / SolM, Users_Digits) Else Pur14 = 0
                                    If Pur15 >= TNPrice Or Pur15 = 0 Then Pur15 = TNPrice
                                    ' First-unit prices are derived back by multiplying by
                                    ' NumType, e.g. 2 × 12 = 24.
                                    Pur01 = Math.Round(Pur11 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                    Pur02 = Math.Round(Pur12 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                    Pur03 = Math.Round(Pur13 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                    Pur04 = Math.Round(Pur14 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                    Pur05 = Math.Round(Pur15 * Val(DS.Tables("Stock_A").Rows(0)("NumType").ToString), Users_Digits)
                                End If
                            End If
                        End If
                        '   غير المرتبطة وحدات
                        If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType) Then
                            Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, Users_Digits)
                            Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
                        ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType) Then
                            Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + Qty, Users_Digits)
                            Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Qty, Users_Digits)
                        End If

                        '   أمر مرتجع.مبيعات
                    Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                        ' Returns lower Rased1 and the input counts by the same amounts a sale
                        ' raised them; the Pur price figures are left as they were.
                        If Send Then
                            'حركة_رصيد
                            Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - Total * MSolM, Users_Digits)
                            Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Total * MSolM, Users_Digits)
                            'حجم_المخرجات
                            If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType) Then
                                Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                                Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                            ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType) Then
                                Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - Qty, Users_Digits)
                                Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Qty, Users_Digits)
                            End If
                        End If
                        '   غير المرتبطة وحدات
                        If (DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType) Then
                            Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                            Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                        ElseIf (DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType) Then
                            Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - Qty, Users_Digits)
                            Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Qty, Users_Digits)
                        End If
                End Select

                'SET OFF
                If Send Then
                    ' Same on-hand formula as the other paths, recomputed only when Send posted
                    ' the counters.
                    Stock_A_NumNow1 = Math.Round((Stock_A_NumIn1 + Stock_A_FNum1) - Stock_A_NumOut1, Users_Digits)
                    Stock_A_NumNow2 = Math.Round((Stock_A_NumIn2 + Stock_A_FNum2) - Stock_A_NumOut2, Users_Digits)
                    Stock_B_NumNow1 = Math.Round((Stock_B_NumIn1 + Stock_B_FNum1) - Stock_B_NumOut1, Users_Digits)
                    Stock_B_NumNow2 = Math.Round((Stock_B_NumIn2 + Stock_B_FNum2) - Stock_B_NumOut2, Users_Digits)
                End If
                Stock_A_UNumNow1 = Math.Round((Stock_A_UNumIn1 + Stock_A_UFNum1) - Stock_A_UNumOut1, Users_Digits)
                Stock_A_UNumNow2 = Math.Round((Stock_A_UNumIn2 + Stock_A_UFNum2) - Stock_A_UNumOut2, Users_Digits)
                Stock_B_UNumNow1 = Math.Round((Stock_B_UNumIn1 + Stock_B_UFNum1) - Stock_B_UNumOut1, Users_Digits)
                Stock_B_UNumNow2 = Math.Round((Stock_B_UNumIn2 + Stock_B_UFNum2) - Stock_B_UNumOut2, Users_Digits)
                ' Writes the assembled item's counters and any updated price figures back for the
                ' caller's unit and color.
                UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0)("Code").ToString, BPay, Stock, Mensure, SColor)
            End If
        End If
        ' DS.Clear removes the rows of every table in the shared DataSet, so no path leaves staged
        ' rows behind for the next call.
        DS.Clear()
    End Sub

End Module
