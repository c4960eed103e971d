' Reverses the stock effect of one invoice line for an item code by adjusting in-memory stock
' counters and then saving them. Remove_Items_Gather finds the item in Stock_A, runs Read_Stock_A
' and Open_Stock_B, and works out a unit conversion ratio in MSolM. It then subtracts from the
' counters for sales and outgoing invoice types and adds to them for their returns. Gather selects
' the In counters and Rased1, otherwise the Out counters and Rased2. Send decides whether the
' Rased and NumIn/NumOut counters move or only the U-prefixed ones.
Imports System.Data.OleDb
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Partial Module Module4

    ''' <summary>
    ''' Relies on module state: DS, MSolM, Users_Digits and the Stock_A_/Stock_B_ counters. A NoInv
    ''' outside the listed Arabic and English type names changes no counters, but balances are still
    ''' recalculated and UpDate_Stock_A_B still runs. An unknown BCode changes nothing. Exceptions
    ''' are not caught here and reach the caller after DS is cleared.
    ''' </summary>
    Public Sub Remove_Items_Gather(ByVal NoInv As String, ByVal Money As String, ByVal SolM As Double, ByVal Send As Boolean, ByVal BCode As String, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal Total As Double, ByVal Gather As Boolean, ByVal NumInv As Integer, ByVal BPay As String)
        Try
        ' Single quotes are doubled so the code stays a valid SQL literal; only the first matching
        ' row is used below.
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            ' معايرة المخزون
            Read_Stock_A()
            ' Starting from the invoice's own SolM makes the ratio 1 whenever no other factor is
            ' found.
            MSolM = SolM
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, Stock, Mensure, SColor)
            ' The item's stored Money is compared as an exact string with the invoice's Money; a
            ' mismatch sends the lookup to Stock_D.
            If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                ' Only a Stock_D row with an empty CodeB, the item's Money and this NumInv
                ' supplies the factor; with no such row, MSolM keeps SolM and the ratio stays 1.
                Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Money").ToString, "'", "''") & "' And [NumInv] = " & NumInv, "Stock_D", DS)
                If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                ' Only Stock_D is cleared, so the Stock_A row read above stays available for the
                ' rest of the method.
                DS.Tables("Stock_D").Clear()
            End If
            ' Users_Check(33) sets the direction of the ratio, rounded to five places. For
            ' example, SolM 2 and a Stock_D SolM of 4 give 2/4 = 0.5 when it is True and 4/2 = 2
            ' otherwise. Only Total is scaled by the ratio; Qty never is.
            If Users_Check(33) = True Then
                MSolM = Math.Round(SolM / MSolM, 5)
            Else
                MSolM = Math.Round(MSolM / SolM, 5)
            End If
            ' Gather sends the change to the In side (NumIn, UNumIn, Rased1); otherwise it goes to
            ' the Out side (NumOut, UNumOut, Rased2).
            If Gather Then
                Select Case NoInv
                    Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                        ' With Send, the value moves by Total times the ratio. For example, Total
                        ' 100 with ratio 0.5 takes 50 off Rased1 for both Stock_A and Stock_B.
                        If Send Then
                            ' حساب كمية المواد المرسلة
                            Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - (Total * MSolM), Users_Digits)
                            Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Total * MSolM), Users_Digits)
                            ' SType picks the unit column by matching Type1 first, then Type2. If
                            ' it matches neither, no quantity changes even though Rased has
                            ' already moved.
                            If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                                ' كمية الوحدة الأساسية التي دخلت المخزن
                                Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                                Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                                ' كمية الوحدة الفرعية الاولى التي دخلت المخزن
                                Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - Qty, Users_Digits)
                                Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Qty, Users_Digits)
                            End If
                        End If
                        ' The U-prefixed counters change whether or not Send is set, using the
                        ' same unit match.
                        If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                            Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                            Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                        ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                            Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - Qty, Users_Digits)
                            Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Qty, Users_Digits)
                        End If
                    ' Return invoice types mirror the case above, adding where it subtracts.
                    Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                        If Send Then
                            ' حساب كمية المواد المرسلة
                            Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + (Total * MSolM), Users_Digits)
                            Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Total * MSolM), Users_Digits)
                            If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                                ' كمية الوحدة الأساسية التي دخلت المخزن
                                Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, Users_Digits)
                                Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                            ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                                ' كمية الوحدة الفرعية الاولى التي دخلت المخزن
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
                End Select
            Else
                ' The same two invoice type groups are used as in the Gather branch, but here they
                ' act on Rased2 and the Out counters.
                Select Case NoInv
                    Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                        If Send Then
                            ' حساب كمية المواد المرسلة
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
                    Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                        If Send Then
                            ' حساب كمية المواد المرسلة
                            Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + (Total * MSolM), Users_Digits)
                            Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + (Total * MSolM), Users_Digits)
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
                End Select
            End If
            ' Each unit's current balance is In plus FNum minus Out, recomputed only when Send has
            ' let those inputs change.
            If Send Then
                Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            ' The U balances are always recomputed, because the U counters change on any call
            ' whose SType matches a unit.
            Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
            Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
            ' Writes the adjusted counters back using the same key values that were passed to
            ' Open_Stock_B.
            UpDate_Stock_A_B(BCode, BPay, Stock, Mensure, SColor)
        End If
        Finally
            ' Runs even when a query or update throws, and empties every table in DS, not only
            ' Stock_A, so callers cannot rely on DS contents afterwards.
            DS.Clear()
        End Try
    End Sub

End Module
