' Reverses or moves stock quantities and values for one item code, working through shared module
' state. Each routine reads the item's Stock_A row into the shared DataSet DS, calls Read_Stock_A
' and Open_Stock_B with a store key, adjusts the Stock_A_* and Stock_B_* figures in memory, then
' writes them with UpDate_Stock_A_B under the same keys. Remove_Gather_Items11 backs out a posted
' movement on both item and store figures, first scaling its value by a currency ratio.
' Add_Moving_Items11 and Remove_Moving_Items11 mirror each other: one moves a quantity from FStock
' to TStock at the item's cost price, the other moves it back. Send gates the posted figures,
' while the U-prefixed figures change on every call.
Imports ADODB
Imports MySql.Data.MySqlClient

Partial Module Module8
    ''' <summary>
    ''' Undoes one line of a movement. Gather picks the incoming figures (NumIn, Rased1) over the
    ''' outgoing ones (NumOut, Rased2), and the value is scaled by the ratio between SolM and the
    ''' rate stored for the item's own currency.
    ''' </summary>
    Public Sub Remove_Gather_Items11(ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String,
    ByVal Mensure As String, ByVal SColor As String, ByVal Serial As Double, ByVal Qty As Double,
    ByVal Total As Double, ByVal Gather As Boolean, ByVal Money As String, ByVal SolM As Double, ByVal NumInv As Integer, ByVal BPay As String)
        ' Unlike the two transfer routines below, any failure here jumps to the handler rather
        ' than being skipped.
        On Error GoTo Remove_Gather_Failed
        ' Single quotes in the code are doubled so the value stays one SQL literal.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        ' An unknown code changes nothing; the routine only clears DS and returns.
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            ' Starting from SolM makes the ratio below exactly 1 when the item's currency matches
            ' Money.
            MSolM = SolM
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, Stock, Mensure, SColor)
            If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                ' The rate is taken from the Stock_D row with an empty CodeB for the item's
                ' currency on invoice NumInv.
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & DS.Tables("Stock_A").Rows(0).Item("Money").ToString & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                ' With no such row, MSolM keeps SolM and the ratio stays 1.
                If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                DS.Tables("Stock_D").Clear()
            End If
            ' Users_Check(33) picks the direction of the ratio: with SolM 1 and a stored rate of 4
            ' it gives 0.25, otherwise 4. The result is rounded to 5 places.
            If Users_Check(33) Then MSolM = Math.Round(SolM / MSolM, 5) Else MSolM = Math.Round(MSolM / SolM, 5)
            If Not Gather Then
                If Send Then
                    ' Total is converted before it is removed: Total 100 with a ratio of 0.25
                    ' lowers Rased2 by 25 on both the item and the store.
                    Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - (Total * MSolM), Users_Digits)
                    Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - (Total * MSolM), Users_Digits)
                    Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - Qty, Users_Digits)
                    Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - Qty, Users_Digits)
                    Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - Serial, Users_Digits)
                    Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - Serial, Users_Digits)
                End If
                ' The U-prefixed counts are reversed whether or not Send is set.
                Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - Qty, Users_Digits)
                Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - Qty, Users_Digits)
                Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - Serial, Users_Digits)
                Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - Serial, Users_Digits)
            Else
                If Send Then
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
            End If
            ' Current stock is opening count plus incoming minus outgoing. With In 10, FNum 5 and
            ' Out 4 it is 11, so it must be recomputed after In or Out change.
            If Send Then
                Stock_A_NumNow1 = Math.Round((Stock_A_NumIn1 + Stock_A_FNum1) - Stock_A_NumOut1, Users_Digits)
                Stock_A_NumNow2 = Math.Round((Stock_A_NumIn2 + Stock_A_FNum2) - Stock_A_NumOut2, Users_Digits)
                Stock_B_NumNow1 = Math.Round((Stock_B_NumIn1 + Stock_B_FNum1) - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round((Stock_B_NumIn2 + Stock_B_FNum2) - Stock_B_NumOut2, Users_Digits)
            End If
            ' The U-prefixed current counts follow the same formula from their own U-prefixed
            ' inputs.
            Stock_A_UNumNow1 = Math.Round((Stock_A_UNumIn1 + Stock_A_UFNum1) - Stock_A_UNumOut1, Users_Digits)
            Stock_A_UNumNow2 = Math.Round((Stock_A_UNumIn2 + Stock_A_UFNum2) - Stock_A_UNumOut2, Users_Digits)
            Stock_B_UNumNow1 = Math.Round((Stock_B_UNumIn1 + Stock_B_UFNum1) - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round((Stock_B_UNumIn2 + Stock_B_UFNum2) - Stock_B_UNumOut2, Users_Digits)
            ' Writes item and store figures together, keyed by the same code, pay, store, measure
            ' and colour passed to Open_Stock_B.
            UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
        End If
        ' Clearing DS also drops the Stock_D table read earlier.
        DS.Clear()
        Exit Sub
Remove_Gather_Failed:
        ' A failing step stops the reversal: the shared DS is emptied and the failure is raised to
        ' the caller.
        DS.Clear()
        Throw Err.GetException()
    End Sub

    ''' <summary>
    ''' Moves Qty and Serial from store FStock to store TStock. Only Stock_B_* figures are adjusted;
    ''' the Stock_A_* item figures are written back as read.
    ''' </summary>
    Public Sub Add_Moving_Items11(ByVal Send As Boolean, ByVal BCode As String, ByVal FStock As String, ByVal TStock As String,
        ByVal Mensure As String, ByVal SColor As String, ByVal Serial As Double, ByVal Qty As Double, ByVal BPay As String)
        ' Errors while reading and adjusting are skipped, so a failed lookup leaves fields as they
        ' were and the routine carries on.
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, FStock, Mensure, SColor)
            ' The source loses the quantity from its incoming counts; its outgoing counts are not
            ' touched.
            If Send Then
                Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Serial, Users_Digits)
                ' NoTK selects which cost price values the quantity: five labels map to Pur02
                ' through Pur06, and any other text leaves Rased1 unchanged. With Qty 3 and a
                ' price of 10 the source loses 30.
                If DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "آخر سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur02, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أعلى سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur03, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "وسطي التكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur04, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أدنى سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur05, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "سعر تكلفة ثابت" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur06, Users_Digits)
                End If
            End If
            ' The U-prefixed incoming counts drop whether or not Send is set.
            Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
            Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Serial, Users_Digits)
            If Send Then
                Stock_B_NumNow1 = Math.Round((Stock_B_NumIn1 + Stock_B_FNum1) - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round((Stock_B_NumIn2 + Stock_B_FNum2) - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_B_UNumNow1 = Math.Round((Stock_B_UNumIn1 + Stock_B_UFNum1) - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round((Stock_B_UNumIn2 + Stock_B_UFNum2) - Stock_B_UNumOut2, Users_Digits)
            ' Err is reset so only a failure in writing the source is caught by the check below.
            Err.Clear()
            UpDate_Stock_A_B(BCode, BPay, FStock, Mensure, SColor)
            ' A failed source write stops the move before the target is touched: DS is emptied and
            ' the error is raised.
            If Err.Number <> 0 Then
                Dim FErr As Exception = Err.GetException()
                DS.Clear()
                On Error GoTo 0
                Throw FErr
            End If
            ' Once the source is written, a failure on the target store is raised to the caller.
            On Error GoTo 0

            ' The Stock_A row must still be in DS here, since its Number and NoTK key and value
            ' the target side.
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, TStock, Mensure, SColor)
            If Send Then
                ' The target gains exactly what the source lost, using the same cost price, so
                ' value and count are conserved across the two stores.
                Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Serial, Users_Digits)
                If DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "آخر سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur02, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أعلى سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur03, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "وسطي التكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur04, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أدنى سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur05, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "سعر تكلفة ثابت" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur06, Users_Digits)
                End If
            End If
            ' U-prefixed target counts rise unconditionally, matching the source side.
            Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
            Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Serial, Users_Digits)
            If Send Then
                Stock_B_NumNow1 = Math.Round((Stock_B_NumIn1 + Stock_B_FNum1) - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round((Stock_B_NumIn2 + Stock_B_FNum2) - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_B_UNumNow1 = Math.Round((Stock_B_UNumIn1 + Stock_B_UFNum1) - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round((Stock_B_UNumIn2 + Stock_B_UFNum2) - Stock_B_UNumOut2, Users_Digits)
            ' The target is written under TStock, the key given to the second Open_Stock_B call.
            UpDate_Stock_A_B(BCode, BPay, TStock, Mensure, SColor)
        End If
        ' DS is cleared only on this normal path; an error raised from the target step leaves here
        ' before this line.
        DS.Clear()
    End Sub

    ''' <summary>
    ''' Reverses Add_Moving_Items11 called with the same arguments: FStock gets the quantity and
    ''' value back, and TStock gives them up.
    ''' </summary>
    Public Sub Remove_Moving_Items11(ByVal Send As Boolean, ByVal BCode As String, ByVal FStock As String,
        ByVal TStock As String, ByVal Mensure As String, ByVal SColor As String, ByVal Serial As Double, ByVal Qty As Double, ByVal BPay As String)
        ' Errors are skipped until the source write, as in Add_Moving_Items11.
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, FStock, Mensure, SColor)
            If Send Then
                ' The source's incoming counts rise by Qty and Serial, undoing the decrease made
                ' when the move was recorded.
                Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Serial, Users_Digits)
                ' The same NoTK label picks the price, so the value restored equals the value
                ' removed as long as Pur02 to Pur06 have not changed.
                If DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "آخر سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur02, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أعلى سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur03, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "وسطي التكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur04, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أدنى سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur05, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "سعر تكلفة ثابت" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + Qty * Pur06, Users_Digits)
                End If
            End If
            Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
            Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Serial, Users_Digits)
            If Send Then
                Stock_B_NumNow1 = Math.Round((Stock_B_NumIn1 + Stock_B_FNum1) - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round((Stock_B_NumIn2 + Stock_B_FNum2) - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_B_UNumNow1 = Math.Round((Stock_B_UNumIn1 + Stock_B_UFNum1) - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round((Stock_B_UNumIn2 + Stock_B_UFNum2) - Stock_B_UNumOut2, Users_Digits)
            ' Err is reset so only a failure in writing the source is caught by the check below.
            Err.Clear()
            UpDate_Stock_A_B(BCode, BPay, FStock, Mensure, SColor)
            ' A failed source write stops the reversal before TStock is touched.
            If Err.Number <> 0 Then
                Dim FErr As Exception = Err.GetException()
                DS.Clear()
                On Error GoTo 0
                Throw FErr
            End If
            ' Once the source is written, a failure on the target store is raised to the caller.
            On Error GoTo 0

            ' Loads the target store's figures under TStock before they are reduced.
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, TStock, Mensure, SColor)
            If Send Then
                ' Subtracting the same Qty and Serial from TStock returns both stores to their
                ' counts from before the move.
                Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Serial, Users_Digits)
                If DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "آخر سعر تكلفة" Then
                    ' Rased1 on TStock drops by Qty times the chosen price. A label outside the
                    ' five leaves it as is on both stores.
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur02, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أعلى سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur03, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "وسطي التكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur04, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أدنى سعر تكلفة" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur05, Users_Digits)
                ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "سعر تكلفة ثابت" Then
                    Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - Qty * Pur06, Users_Digits)
                End If
            End If
            ' The U-prefixed counts drop even when Send is False.
            Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
            Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Serial, Users_Digits)
            If Send Then
                Stock_B_NumNow1 = Math.Round((Stock_B_NumIn1 + Stock_B_FNum1) - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round((Stock_B_NumIn2 + Stock_B_FNum2) - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_B_UNumNow1 = Math.Round((Stock_B_UNumIn1 + Stock_B_UFNum1) - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round((Stock_B_UNumIn2 + Stock_B_UFNum2) - Stock_B_UNumOut2, Users_Digits)
            ' The target is written last, so a failure here leaves the source already restored.
            UpDate_Stock_A_B(BCode, BPay, TStock, Mensure, SColor)
        End If
        DS.Clear()
    End Sub

End Module
