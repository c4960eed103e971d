' Reverses the stock effect of one invoice line on an item. It looks up the item's Stock_A row by
' code, calls Read_Stock_A and Open_Stock_B, then subtracts or shifts the line's quantity and
' value in the module-level Stock_A_* and Stock_B_* counters, chosen by invoice kind. It then
' recomputes the on-hand figures and passes the item to UpDate_Stock_A_B. The counters and the
' shared DS dataset carry all state between these calls, so the reads must come before the
' arithmetic and the update after it.
Imports System.Data.OleDb
Imports System.Data
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.SqlClient
Imports System.Net.Mail
Imports Microsoft.VisualBasic.Compatibility
Imports Microsoft.VisualBasic.Compatibility.VB6
Partial Module Module4
    ''' <summary>
    ''' CodeInv picks the branch: 0 adjusts out counters, 1 adjusts in counters, and 2 moves
    ''' quantity between the two units. Any other value skips the adjustments, but the on-hand
    ''' figures are still recomputed and the update still runs.
    ''' </summary>
    Public Sub Remove_Balance_Items(ByVal CodeInv As Byte, ByVal TTotal2 As Double, ByVal SolOther As Double, ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal Total As Double, ByVal Money As String, ByVal SolM As Double, ByVal NumInv As Integer, ByVal BPay As String)
        ' Any statement that raises an error stops the procedure and the error passes to the caller.
        On Error GoTo 0
        ' Holds this line's share of the invoice's extra charges, used only when CodeInv is 1.
        Dim XXX As Double
        ' Apostrophes in the code are doubled so the value stays inside the SQL string literal.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        ' If the code matches no row, no counter changes and only DS is cleared.
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            ' MSolM starts as the line's own rate, so it stays unchanged when the currencies
            ' match.
            MSolM = SolM
            Open_Stock_B(CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString), BCode, BPay, Stock, Mensure, SColor)
            ' If the item's currency differs from the line's, the rate is taken from the Stock_D
            ' row with an empty CodeB for the item's currency on the same invoice. If no such row
            ' exists, MSolM remains SolM and the ratio below becomes 1.
            If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = CDbl(DS.Tables("Stock_D").Rows(0).Item("SolM").ToString)
                DS.Tables("Stock_D").Clear()
            End If
            ' Users_Check(33) sets which way the ratio goes. For example, with SolM 4 and MSolM 2,
            ' the factor is 2 when the check is true and 0.5 when it is false, rounded to five
            ' decimals.
            If Users_Check(33) = True Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If
            ' Value Total*MSolM comes off Rased2, and Qty comes off the out count for whichever
            ' unit (Type1 or Type2) matches SType. If SType matches neither unit, no quantity
            ' changes. Send gates only the plain counters; the U counters are always reduced.
            If CodeInv = 0 Then
                If Send = True Then
                    Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - (Total * MSolM), Users_Digits)
                    Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - (Total * MSolM), Users_Digits)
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
            ElseIf CodeInv = 1 Then
                ' XXX spreads SolOther in proportion to this line's total. For example, Total 100,
                ' SolOther 50, TTotal2 1000 and MSolM 1 give 5. A zero TTotal2 gives 0, which
                ' avoids a division by zero.
                If TTotal2 <> 0 Then
                    XXX = Math.Round((Total * SolOther / TTotal2) * MSolM, Users_Digits)
                Else
                    XXX = 0
                End If
                If Send = True Then
                    ' The value removed is the converted line total plus its share of extra
                    ' charges.
                    Stock_A_Rased1 = Math.Round((Stock_A_Rased1 - (Total * MSolM)) - XXX, Users_Digits)
                    Stock_B_Rased1 = Math.Round((Stock_B_Rased1 - (Total * MSolM)) - XXX, Users_Digits)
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
            ElseIf CodeInv = 2 Then
                ' Reverses a unit conversion, where NumType is the number of second units in one
                ' first unit. For example, Qty 3 and NumType 12 lower NumIn1 by 3 and raise NumIn2
                ' by 36. A negative Qty does the opposite, and Qty 0 changes nothing. Val gives 0
                ' for a non-numeric NumType.
                If Send = True Then
                    If Qty > 0 Then
                        Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                        Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                        Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + (Qty * Val(DS.Tables("Stock_A").Rows(0).Item("NumType").ToString)), Users_Digits)
                        Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + (Qty * Val(DS.Tables("Stock_A").Rows(0).Item("NumType").ToString)), Users_Digits)
                    ElseIf Qty < 0 Then
                        Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Math.Abs(Qty), Users_Digits)
                        Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Math.Abs(Qty), Users_Digits)
                        Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - (Math.Abs(Qty) * Val(DS.Tables("Stock_A").Rows(0).Item("NumType").ToString)), Users_Digits)
                        Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - (Math.Abs(Qty) * Val(DS.Tables("Stock_A").Rows(0).Item("NumType").ToString)), Users_Digits)
                    End If
                End If
                If Qty > 0 Then
                    Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                    Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                    Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + (Qty * Val(DS.Tables("Stock_A").Rows(0).Item("NumType").ToString)), Users_Digits)
                    Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + (Qty * Val(DS.Tables("Stock_A").Rows(0).Item("NumType").ToString)), Users_Digits)
                ElseIf Qty < 0 Then
                    Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Math.Abs(Qty), Users_Digits)
                    Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Math.Abs(Qty), Users_Digits)
                    Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - (Math.Abs(Qty) * Val(DS.Tables("Stock_A").Rows(0).Item("NumType").ToString)), Users_Digits)
                    Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - (Math.Abs(Qty) * Val(DS.Tables("Stock_A").Rows(0).Item("NumType").ToString)), Users_Digits)
                End If
            End If
            ' On hand equals in plus opening minus out. The plain figures are recomputed only when
            ' Send is true, while the U figures below are always recomputed.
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
            ' Passes the same key fields used by Open_Stock_B so the adjusted counters go back to
            ' the same item.
            UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
        End If
        ' Clears every table in the shared DS, including the Stock_A rows read above, whether or
        ' not the item was found.
        DS.Clear()
    End Sub

End Module
