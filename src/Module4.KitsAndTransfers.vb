Partial Module Module4
#Region "حذف الاصناف"
    ''' <summary>
    ''' Undoes one line's effect on an item. Gather True reverses the in-side counters and Rased1,
    ''' and False reverses the out-side counters and Rased2. Qty comes off the slot whose Type1 or
    ''' Type2 equals SType. If neither matches, the quantities stay put but the Send value change
    ''' still applies. An unknown BCode does nothing beyond clearing DS.
    ''' </summary>
    Public Sub Remove_Gather_Items(ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal Total As Double, ByVal Gather As Boolean, ByVal Money As String, ByVal SolM As Double, ByVal NumInv As Integer, ByVal BPay As String)
        ' Any error jumps to the handler below, so no later step runs, and UpDate_Stock_A_B is
        ' skipped if the failure comes before it.
        On Error GoTo Remove_Gather_Failed
        ' Single quotes in the code are doubled so the value stays inside the SQL literal. The row
        ' lands in the DS table Stock_A, which later lines read as Rows(0).
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            ' MSolM starts as the line's own SolM. It is replaced only when the item's stored
            ' Money differs from the line's Money and a matching Stock_D rate row exists.
            MSolM = SolM
            Open_Stock_B(CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString), BCode, BPay, Stock, Mensure, SColor)
            If DS.Tables("Stock_A").Rows(0)("Money").ToString <> Money Then
                ' Looks up the rate row for the item's currency in this invoice: empty CodeB,
                ' matching Money and NumInv. With no row found, MSolM keeps SolM and the ratio
                ' below becomes 1.
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0)("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then
                    MSolM = CDbl(DS.Tables("Stock_D").Rows(0)("SolM").ToString)
                End If
                ' Emptying Stock_D keeps this rate row out of any later read of that table in DS.
                DS.Tables("Stock_D").Clear()
            End If
            ' Users_Check(33) chooses the ratio's direction. With SolM 2 and a Stock_D SolM of 4,
            ' the ratio is 0.5 when the check holds and 2 otherwise. With matching currencies both
            ' directions give 1.
            If Users_Check(33) Then MSolM = Math.Round(SolM / MSolM, 5) Else MSolM = Math.Round(MSolM / SolM, 5)
            If Gather Then
                If Send Then
                    ' Total is converted by the ratio before it leaves the balance: Total 100 with
                    ' ratio 0.5 takes 50 off both Rased1 values.
                    Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - (Total * MSolM), Users_Digits)
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Total * MSolM), Users_Digits)
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                        Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - Qty, Users_Digits)
                        Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Qty, Users_Digits)
                    End If
                End If
                ' The U counters are reversed whether or not Send is set.
                If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                    Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                    Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                    Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - Qty, Users_Digits)
                    Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Qty, Users_Digits)
                End If
            Else
                ' The out-side branch mirrors the in-side one, using Rased2 and the NumOut
                ' counters instead.
                If Send Then
                    Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - (Total * MSolM), Users_Digits)
                    Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - (Total * MSolM), Users_Digits)
                    If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                        Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - Qty, Users_Digits)
                        Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - Qty, Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                        Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - Qty, Users_Digits)
                        Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - Qty, Users_Digits)
                    End If
                End If
                If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                    Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - Qty, Users_Digits)
                    Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - Qty, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                    Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - Qty, Users_Digits)
                    Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - Qty, Users_Digits)
                End If
            End If
            ' Current balances follow in plus opening minus out. The posted ones are rebuilt only
            ' when Send changed their inputs. Example: NumIn1 10, FNum1 5 and NumOut1 3 give
            ' NumNow1 12.
            If Send Then
                Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            ' The U balances are rebuilt on every call because their in or out counters may have
            ' changed above.
            Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
            Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
            ' Writes the adjusted counters back for the same store, unit and color that were
            ' passed to Open_Stock_B.
            UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
        End If
        ' DS is shared, so it is emptied before returning, which keeps this item's tables out of
        ' the next caller's reads.
        DS.Clear()
        Exit Sub
Remove_Gather_Failed:
        ' A failing step stops the reversal: the shared DS is emptied and the failure is raised to
        ' the caller.
        DS.Clear()
        Throw Err.GetException()
    End Sub

#End Region
#Region "نقل الاصناف"
    ''' <summary>
    ''' Moves Qty of an item from FStock to TStock. The source Stock_B row is lowered and saved,
    ''' then the target row is loaded, raised by the same amounts and saved. No Stock_A_* counter is
    ''' changed here.
    ''' </summary>
    Public Sub Add_Moving_Items(ByVal Send As Boolean, ByVal BCode As String, ByVal FStock As String, ByVal TStock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal BPay As String)
        ' Errors while reading and adjusting the source are passed over; only the source write is
        ' checked below.
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            ' Loads the source store's Stock_B counters. They are overwritten when the target is
            ' opened later, so the source must be saved first.
            Open_Stock_B(CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString), BCode, BPay, FStock, Mensure, SColor)
            ' With Send set, the posted NumIn and Rased1 move too; without it only the U counters
            ' change.
            If Send Then
                If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                    Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                    ' The cost basis is picked by the item's NoTK label: each of five labels
                    ' selects one of Pur02 to Pur06 for the Type1 slot. An unrecognised label
                    ' leaves Rased1 unchanged while the quantity still moves.
                    If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur02), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur03), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur04), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur05), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur06), Users_Digits)
                    End If
                ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                    ' The Type2 slot takes its cost from Pur12 to Pur16 but still adjusts Rased1,
                    ' the same value balance the Type1 slot uses.
                    Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Qty, Users_Digits)
                    If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur12), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur13), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur14), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur15), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur16), Users_Digits)
                    End If
                End If
            End If
            ' The U counter leaves the source on every call, matched by the same SType rule.
            If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
            ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Qty, Users_Digits)
            End If
            If Send Then
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
            ' Clearing Err here means the check below reports only a failure of the source write,
            ' not errors passed over earlier.
            Err.Clear()
            UpDate_Stock_A_B(BCode, BPay, FStock, Mensure, SColor)
            ' If the source was not written, the move stops before touching the target, DS is
            ' cleared and the error is raised.
            If Err.Number <> 0 Then
                Dim FErr As Exception = Err.GetException()
                DS.Clear()
                On Error GoTo 0
                Throw FErr
            End If
            ' Once the source is written, a failure on the target store is raised to the caller.
            On Error GoTo 0
            ' Reloads the Stock_B counters for the target store, reusing the Stock_A row still in
            ' DS.
            Open_Stock_B(CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString), BCode, BPay, TStock, Mensure, SColor)
            If Send Then
                If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                    Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                    If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then
                        ' Example: Qty 3 with a cost of 10 for the matching label adds 30 to the
                        ' target's Rased1, the same 30 that was taken from the source.
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur02), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur03), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur04), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur05), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur06), Users_Digits)
                    End If
                ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                    Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Qty, Users_Digits)
                    If DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "آخر سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur12), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أعلى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur13), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "وسطي التكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur14), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "أدنى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur15), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0)("NoTK").ToString = "سعر تكلفة ثابت" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur16), Users_Digits)
                    End If
                End If
            End If
            ' The target gains the U quantity just as the source lost it, keeping the two rows in
            ' step.
            If DS.Tables("Stock_A").Rows(0)("Type1").ToString = SType Then
                Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
            ElseIf DS.Tables("Stock_A").Rows(0)("Type2").ToString = SType Then
                Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Qty, Users_Digits)
            End If
            ' Balances are recomputed from the target's own opening and out counters, not the
            ' source's.
            If Send Then
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
            ' Saves the target row under TStock with the same code, pay, unit and color as the
            ' source.
            UpDate_Stock_A_B(BCode, BPay, TStock, Mensure, SColor)
        End If
        ' Reached only after the target write succeeds, since errors now propagate to the caller.
        DS.Clear()
    End Sub

#End Region
End Module
