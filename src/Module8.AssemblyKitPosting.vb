' Posts one assembly-kit line of a buy invoice to stock, choosing one of three paths from Gather
' and Ok. The component path reads the kit's Stock_C parts, prices each one, writes one Stock_G
' row per part, adds it to the out counters and returns the summed cost in TTotal. The second path
' moves the kit item itself out using the caller's TTotal, and the gather path moves the kit item
' in and refreshes its cost figures. Each path loads the item into the shared DS and the
' module-level Stock_A_/Stock_B_ counters through Read_Stock_A and Open_Stock_B, converts currency
' through Stock_D, adjusts the counters and writes them back with UpDate_Stock_A_B.
Imports System.Math
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.Compatibility
Partial Module Module8
    '«««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««
    'BUY
    '«««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««««
    'Insert Collection
    Public Sub Add_Gather_Items11(ByVal NumRec As Integer, ByVal Send As Boolean, ByVal NumCode As Integer, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal Serial As Double, ByVal SType As Double, ByVal Qty As Double, ByVal Gather As Boolean, ByRef TTotal As Double, ByVal Ok As Boolean, ByVal Money As String, ByVal SolM As Double, ByVal SDate As Date, ByVal BPay As String)
        ' Any runtime error is passed to the caller, so no later step runs after a failed one.
        ' If NumCode has no Stock_A row, ItemName$ stays empty.
        On Error GoTo 0
        Dim ItemName$
        Dim NewQty As Double 'Stock_C Field
        Dim NewSerial As Double 'Stock_C Field
        Dim NewType As Double 'Stock_C Field

        Dim Total As Double 'Stock_G Field
        Dim UPrice As Double 'Stock_G Field
        Dim i As Integer
        Dim FTotal As Double
        Dim FTTotal As Double
        ' Gather takes precedence: when it is True, Ok is ignored. With Gather False, Ok True
        ' expands the kit into its parts, and Ok False moves the kit item as a whole.
        If Not Gather And Ok Then
            ' Here Stock_A only supplies the kit's name, which is later written into each part
            ' row's Note column. Stock_C rows with a zero NumCode are excluded from the parts.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumCode & " And [NumCode] <> 0", "Stock_C", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then ItemName$ = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
            ' TTotal is ByRef: on this path it is reset and then accumulates the rounded line
            ' totals of all parts, and the caller receives that sum. The other two paths read
            ' TTotal as input instead.
            TTotal = 0
            ' The kit row is cleared so that the part lookup inside the loop leaves the part's own
            ' row at Rows(0) of Stock_A.
            DS.Tables("Stock_A").Clear()
            For i = 0 To DS.Tables("Stock_C").Rows.Count - 1
                ' NumCode of each Stock_C row is the part's item number. A part with no Stock_A
                ' row is skipped with no insert, no counter change and no advance of NumP.
                Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & DS.Tables("Stock_C").Rows(i).Item("NumCode").ToString, "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    Call Read_Stock_A()
                    ' MSolM starts as the invoice rate SolM, so when the item's currency equals
                    ' Money the ratio below comes out as 1.
                    MSolM = SolM
                    Call Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, DS.Tables("Stock_C").Rows(i).Item("Mensure").ToString, DS.Tables("Stock_C").Rows(i).Item("Color").ToString)
                    'Check Money
                    If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                        ' For an item priced in another currency, the invoice's rate for that
                        ' currency is registered in Stock_D and read back by currency and NumRec
                        ' with an empty CodeB. If no row is found, MSolM keeps SolM.
                        Call Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0).Item("Money").ToString, True)
                        Call Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                        If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                        DS.Tables("Stock_D").Clear()
                    End If
                    ' Users_Check(33) picks the direction of the rate ratio. Example: SolM 1 and a
                    ' Stock_D rate of 0.5 give 2 when the flag is set and 0.5 otherwise. Totals
                    ' are multiplied by this factor before they are added to the Rased value
                    ' counters.
                    If Users_Check(33) Then
                        MSolM = Round(SolM / MSolM, 5)
                    Else
                        MSolM = Round(MSolM / SolM, 5)
                    End If
                    t_NumInv = NumRec 'Stock_C field
                    ' The part's unit price comes from Get_Price, using the part's Stock_C TPrice
                    ' with the invoice's currency and rate. Total is this price times the scaled
                    ' quantity NewQty.
                    UPrice = Get_Price(DS.Tables("Stock_A").Rows(0).Item("Code").ToString, "", DS.Tables("Stock_C").Rows(i).Item("TPrice").ToString, SolM, Money, False)
                    ' Component amounts scale by Serial, not Qty. Example: component Qty 2, Type
                    ' 1, Serial 3 gives NewQty 6, NewSerial 3, NewType 2. A Type of 0 gives NewType 0.
                    NewQty = Round(Val(DS.Tables("Stock_C").Rows(i).Item("Qty").ToString) * Serial, Users_Digits)
                    NewSerial = Round(Val(DS.Tables("Stock_C").Rows(i).Item("Type").ToString) * Serial, Users_Digits)
                    NewType = If(NewSerial <> 0, Round(NewQty / NewSerial, Users_Digits), 0.0)
                    Total = Round(UPrice * NewQty, Users_Digits)
                    TTotal = Round(TTotal + Total, Users_Digits)
                    ' Each part gets its own Stock_G row under invoice NumRec, numbered by the
                    ' running NumP, with TypeE 'X', zero discount and VAT, today's date in both
                    ' date columns and Gather False. NewSerial and NewType are written as quoted
                    ' text, while quantity, price and total are written as bare numbers.
                    Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Replace(Stock, "'", "''") & "', '" & Replace(DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString, "'", "''") & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Code").ToString, "'", "''") & "', '" & Replace(DS.Tables("Stock_A").Rows(0).Item("NameA").ToString, "'", "''") & "', '" & NewSerial & "', '', '" & Replace(ItemName$, "'", "''") & "', '" & Replace(DS.Tables("Stock_C").Rows(i).Item("Mensure").ToString, "'", "''") & "', '" & Replace(DS.Tables("Stock_C").Rows(i).Item("Color").ToString, "'", "''") & "', '" & Format(Now.Date, S_Date) & "', '" & Format(Now.Date, S_Date) & "', '" & NewType & "', 'X', 0, 0, " & NewQty & ", " & UPrice & ", " & Total & ", 0, 0, " & Change_To_String(False))
                    ' Send gates the posted counters: value out (Rased2), quantity out and the
                    ' current balances. The U-prefixed counters below change whether or not Send
                    ' is set.
                    If Send Then
                        Stock_A_Rased2 = Round(Stock_A_Rased2 + (Total * MSolM), Users_Digits)
                        Stock_B_Rased2 = Round(Stock_B_Rased2 + (Total * MSolM), Users_Digits)
                        Stock_A_NumOut1 = Round(Stock_A_NumOut1 + NewQty, Users_Digits)
                        Stock_B_NumOut1 = Round(Stock_B_NumOut1 + NewQty, Users_Digits)
                        Stock_A_NumOut2 = Round(Stock_A_NumOut2 + NewSerial, Users_Digits)
                        Stock_B_NumOut2 = Round(Stock_B_NumOut2 + NewSerial, Users_Digits)
                        ' Balance is in plus FNum minus out. Example: NumIn1 10, FNum1 2 and
                        ' NumOut1 3 give NumNow1 9.
                        Stock_A_NumNow1 = Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                        Stock_A_NumNow2 = Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                        Stock_B_NumNow1 = Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                        Stock_B_NumNow2 = Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
                    End If
                    Stock_A_UNumOut1 = Round(Stock_A_UNumOut1 + NewQty, Users_Digits) 'Untensil
                    Stock_B_UNumOut1 = Round(Stock_B_UNumOut1 + NewQty, Users_Digits) 'Untensil
                    Stock_A_UNumOut2 = Round(Stock_A_UNumOut2 + NewSerial, Users_Digits) 'Untensil
                    Stock_B_UNumOut2 = Round(Stock_B_UNumOut2 + NewSerial, Users_Digits) 'Untensil
                    Stock_A_UNumNow1 = Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits) 'Untensil
                    Stock_A_UNumNow2 = Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits) 'Untensil
                    Stock_B_UNumNow1 = Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits) 'Untensil
                    Stock_B_UNumNow2 = Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits) 'Untensil
                    ' Writes the part's adjusted counters back for its code, payment, store,
                    ' measure and colour before the next part overwrites the shared
                    ' Stock_A_/Stock_B_ variables.
                    Call UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, DS.Tables("Stock_C").Rows(i).Item("Mensure").ToString, DS.Tables("Stock_C").Rows(i).Item("Color").ToString)
                    ' NumP advances only when a row was inserted. It is not reset here, so Stock_G
                    ' numbering continues across calls.
                    NumP += 1
                End If
                DS.Tables("Stock_A").Clear()
                ' Stock_B is cleared for each part so the next Open_Stock_B starts from an empty
                ' table. The Contains check skips the clear when that table was never loaded.
                If DS.Tables.Contains("Stock_B") Then DS.Tables("Stock_B").Clear()
            Next

        ElseIf Not Gather And Not Ok Then
            ' The kit item itself goes out using the caller's Qty, Serial, Mensure and SColor. No
            ' Stock_G row is written on this path.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Call Read_Stock_A()
                MSolM = SolM
                Call Open_Stock_B(NumCode, DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, Mensure, SColor)
                'Check Money
                If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                    Call Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0).Item("Money").ToString, True)
                    Call Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                    If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                    DS.Tables("Stock_D").Clear()
                End If
                If Users_Check(33) Then
                    MSolM = Round(SolM / MSolM, 5)
                Else
                    MSolM = Round(MSolM / SolM, 5)
                End If
                If Send Then
                    ' Value out is TTotal times the rate factor, with TTotal taken as given and
                    ' not multiplied by Qty.
                    Stock_A_Rased2 = Round(Stock_A_Rased2 + (TTotal * MSolM), Users_Digits)
                    Stock_B_Rased2 = Round(Stock_B_Rased2 + (TTotal * MSolM), Users_Digits)
                    Stock_A_NumOut1 = Round(Stock_A_NumOut1 + Qty, Users_Digits)
                    Stock_B_NumOut1 = Round(Stock_B_NumOut1 + Qty, Users_Digits)
                    Stock_A_NumOut2 = Round(Stock_A_NumOut2 + Serial, Users_Digits)
                    Stock_B_NumOut2 = Round(Stock_B_NumOut2 + Serial, Users_Digits)
                    Stock_A_NumNow1 = Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                    Stock_A_NumNow2 = Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                    Stock_B_NumNow1 = Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                    Stock_B_NumNow2 = Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
                End If
                Stock_A_UNumOut1 = Round(Stock_A_UNumOut1 + Qty, Users_Digits) 'Untensil
                Stock_B_UNumOut1 = Round(Stock_B_UNumOut1 + Qty, Users_Digits) 'Untensil
                Stock_A_UNumOut2 = Round(Stock_A_UNumOut2 + Serial, Users_Digits) 'Untensil
                Stock_B_UNumOut2 = Round(Stock_B_UNumOut2 + Serial, Users_Digits) 'Untensil
                Stock_A_UNumNow1 = Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits) 'Untensil
                Stock_A_UNumNow2 = Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits) 'Untensil
                Stock_B_UNumNow1 = Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits) 'Untensil
                Stock_B_UNumNow2 = Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits) 'Untensil
                Call UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, Mensure, SColor)
            End If
            DS.Tables("Stock_A").Clear()
            If DS.Tables.Contains("Stock_B") Then DS.Tables("Stock_B").Clear()
        ElseIf Gather Then
            ' The kit item comes into stock on this path, with TTotal treated as a unit cost.
            Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Call Read_Stock_A()
                MSolM = SolM
                Call Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, Mensure, SColor)
                'Check Money
                If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                    Call Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0).Item("Money").ToString, True)
                    Call Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                    If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                    DS.Tables("Stock_D").Clear()
                End If
                If Users_Check(33) Then
                    MSolM = Round(SolM / MSolM, 5)
                Else
                    MSolM = Round(MSolM / SolM, 5)
                End If
                ' FTotal is TTotal converted by the rate factor, and FTTotal is TTotal times Qty.
                ' Example: TTotal 10, MSolM 2 and Qty 3 give FTotal 20 and FTTotal 30, and add 60
                ' to Rased1.
                FTotal = Round(TTotal * MSolM, Users_Digits)
                FTTotal = Round(TTotal * Qty, Users_Digits)
                If Send Then
                    Stock_A_Rased1 = Round(Stock_A_Rased1 + (FTTotal * MSolM), Users_Digits)
                    Stock_B_Rased1 = Round(Stock_B_Rased1 + (FTTotal * MSolM), Users_Digits)

                    Stock_A_NumIn1 = Round(Stock_A_NumIn1 + Qty, Users_Digits)
                    Stock_B_NumIn1 = Round(Stock_B_NumIn1 + Qty, Users_Digits)
                    Stock_A_NumIn2 = Round(Stock_A_NumIn2 + Serial, Users_Digits)
                    Stock_B_NumIn2 = Round(Stock_B_NumIn2 + Serial, Users_Digits)
                    ' Cost figures change only for a nonzero cost. Pur01 and Pur02 take the latest
                    ' FTotal, Pur03 keeps the highest, and Pur05 keeps the lowest, with a Pur05 of
                    ' 0 treated as unset.
                    If FTotal <> 0 Then
                        Pur01 = FTotal
                        Pur02 = FTotal
                        If Pur03 <= FTotal Then Pur03 = FTotal
                        ' FTTotal is reused here as a quantity: NumIn1 after this posting plus the
                        ' FNum1 read from the Stock_A row. Pur04 is Rased1 divided by it, or 0
                        ' when it is 0. Example: Rased1 60, NumIn1 3 and FNum1 0 give 20.
                        FTTotal = Round(Stock_A_NumIn1 + Val(DS.Tables("Stock_A").Rows(0).Item("FNum1").ToString), Users_Digits)
                        If FTTotal <> 0 Then Pur04 = Round(Stock_A_Rased1 / FTTotal, Users_Digits) Else Pur04 = 0
                        If Pur05 >= FTotal Or Pur05 = 0 Then Pur05 = FTotal
                        'For Pocket
                        Pur11 = Round(Pur01 * SType, Users_Digits)
                        ' Like Pur11, each pocket figure is its cost figure times SType. Example:
                        ' Pur02 20 and SType 12 give 240.
                        Pur12 = Round(Pur02 * SType, Users_Digits)
                        Pur13 = Round(Pur03 * SType, Users_Digits)
                        Pur14 = Round(Pur04 * SType, Users_Digits)
                        Pur15 = Round(Pur05 * SType, Users_Digits)
                    End If
                    Stock_A_NumNow1 = Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                    Stock_A_NumNow2 = Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                    Stock_B_NumNow1 = Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                    Stock_B_NumNow2 = Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
                End If
                ' Incoming quantities go to the NumIn counters here, whereas the other two paths
                ' add to NumOut.
                Stock_A_UNumIn1 = Round(Stock_A_UNumIn1 + Qty, Users_Digits) 'Untensil
                Stock_B_UNumIn1 = Round(Stock_B_UNumIn1 + Qty, Users_Digits) 'Untensil
                Stock_A_UNumIn2 = Round(Stock_A_UNumIn2 + Serial, Users_Digits) 'Untensil
                Stock_B_UNumIn2 = Round(Stock_B_UNumIn2 + Serial, Users_Digits) 'Untensil
                Stock_A_UNumNow1 = Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits) 'Untensil
                Stock_A_UNumNow2 = Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits) 'Untensil
                Stock_B_UNumNow1 = Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits) 'Untensil
                Stock_B_UNumNow2 = Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits) 'Untensil
                Call UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, Mensure, SColor)
            End If
        End If
        ' Clears the rows of every DS table, including Stock_C, so the next call starts from empty
        ' tables.
        DS.Clear()
    End Sub

End Module
