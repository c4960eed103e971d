' Books one stock item against an invoice into module-level stock counters, either by expanding it
' into the component items listed in Stock_C or by posting the item itself. A single Sub covers
' three paths chosen by Gather and Ok, and each path follows the same order. It reads the item's
' Stock_A row into the shared DataSet DS, calls Read_Stock_A and Open_Stock_B, and derives a
' currency ratio, going through Stock_D when the item's Money differs from the invoice's. It then
' adjusts the Stock_A_* and Stock_B_* quantity and value variables by invoice type, recomputes
' on-hand figures and writes them back with UpDate_Stock_A_B. The component path also inserts one
' Stock_G line per component and returns the sum of their totals in TTotal, while the Gather path
' also refreshes the Pur cost figures.
Imports Microsoft.VisualBasic.Compatibility
Imports System.Data.OleDb
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports Microsoft.Office.Interop.Excel
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Runtime.InteropServices
Imports MySql.Data.MySqlClient
Imports System.Management
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Smo.Broker
Imports System.Data.SqlTypes
Imports system.diagnostics
Partial Module Module8

    Public Sub Add_Items_Gather11(ByVal NumRec As Integer, ByVal NoInv As String, ByVal Money As String, ByVal SolM As Double, _
    ByVal Send As Boolean, ByVal NumCode As Integer, ByVal Stock As String, ByVal Mensure As String, ByVal SColor As String, _
    ByVal Serial As Double, ByVal SType As Double, ByVal Qty As Double, ByVal Gather As Boolean, ByRef TTotal As Double, ByVal Ok As Boolean, ByVal SDate As Date, ByVal BPay As String)

        ' Any runtime error is passed to the caller, so no later step runs after a failed one.
        On Error GoTo 0

        Dim SName As String
        Dim SolM1, SolM2 As Double
        Dim i As Integer
        ' Gather and Ok choose the path. Gather False with Ok True books each component of the
        ' item, and Gather False with Ok False adjusts the item's own out counters. Gather True
        ' adjusts the item's in counters and ignores Ok.
        If Gather = False And Ok = True Then
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)
            ' Stock_C rows with this Number list the component items, each with its own NumCode,
            ' Qty, Type, Mensure, Color and TPrice, and rows whose NumCode is 0 are left out. With
            ' no such rows the loop never runs and TTotal comes back as 0.
            Read_To_DataSet("SELECT * FROM [Stock_C] Where [Number] = " & NumCode & " And [NumCode] <> 0", "Stock_C", DS)
            ' SName is the item's own name, later stored in each component line's Note column. If
            ' NumCode has no Stock_A row, Rows(0) raises an error that reaches the caller before
            ' anything is written.
            SName = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
            ' TTotal is ByRef. On this path it is reset and returned as the sum of all component
            ' line totals, while the other two paths only read the value the caller passes in.
            TTotal = 0.0
            ' The item's own row is removed so that, inside the loop, Rows(0) of Stock_A is the
            ' component just read.
            DS.Tables("Stock_A").Clear()
            For i = 0 To DS.Tables("Stock_C").Rows.Count - 1
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & DS.Tables("Stock_C").Rows(i).Item("NumCode").ToString, "Stock_A", DS)
                ' A component whose number has no Stock_A row is skipped entirely: no line is
                ' written, no counter changes and NumP does not advance.
                If DS.Tables("Stock_A").Rows.Count > 0 Then
                    ' Read_Stock_A and Open_Stock_B run before any Stock_A_* or Stock_B_* value
                    ' below is changed, and UpDate_Stock_A_B runs after. The adjustments therefore
                    ' apply to the row keyed by this component's code, BPay, Stock, Mensure and
                    ' Color.
                    Call Read_Stock_A()
                    ' MSolM starts as the invoice rate SolM. When the item's currency equals the
                    ' invoice Money it stays equal to SolM, and the ratio below comes out as 1.
                    MSolM = SolM
                    Call Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, DS.Tables("Stock_C").Rows(i).Item("Mensure").ToString, DS.Tables("Stock_C").Rows(i).Item("Color").ToString)
                    ' When the item is kept in another currency, a Stock_D entry for that currency
                    ' and invoice NumRec is added and its SolM read back. If the query finds no
                    ' row, MSolM keeps the invoice rate.
                    If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                        Call Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0).Item("Money").ToString, True)
                        Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & DS.Tables("Stock_A").Rows(0).Item("Money").ToString.Replace("'", "''") & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                        If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                        DS.Tables("Stock_D").Clear()
                    End If
                    ' Users_Check(33) picks the direction of the ratio used to convert invoice
                    ' amounts into the item's currency. With invoice SolM 2 and Stock_D SolM 4,
                    ' the ratio is 2 / 4 = 0.5 when the check is set and 4 / 2 = 2 otherwise.
                    If Users_Check(33) = True Then
                        MSolM = Math.Round(SolM / MSolM, 5)
                    Else
                        MSolM = Math.Round(MSolM / SolM, 5)
                    End If
                    t_NumInv = NumRec

                    ' The unit price comes from Get_Price using the component's TPrice from
                    ' Stock_C together with the invoice rate and currency.
                    Dim UPrice As Double = Get_Price(DS.Tables("Stock_A").Rows(0).Item("Code").ToString, "", DS.Tables("Stock_C").Rows(i).Item("TPrice").ToString, SolM, Money, False)
                    ' The component Qty and Type are both scaled by Serial. With Qty 2, Type 1 and
                    ' Serial 3, this gives NumOut1 6, NumOut2 3 and SolRet 2. A Type of 0 makes
                    ' NumOut2 0, and then SolRet is set to 0 instead of a division.
                    Dim NumOut1 As Double = Math.Round(Val(DS.Tables("Stock_C").Rows(i).Item("Qty").ToString) * Serial, Users_Digits)
                    Dim NumOut2 As Double = Math.Round(Val(DS.Tables("Stock_C").Rows(i).Item("Type").ToString) * Serial, Users_Digits)
                    Dim SolRet As Double = If(NumOut2 <> 0, Math.Round(NumOut1 / NumOut2, Users_Digits), 0.0)
                    ' Total is the line value in invoice currency. With UPrice 5 and NumOut1 6 it
                    ' is 30, and TTotal grows by 30 for this component.
                    Dim Total As Double = Math.Round(UPrice * NumOut1, Users_Digits)
                    TTotal = Math.Round(TTotal + Total, Users_Digits)

                    ' One Stock_G line is written per component, numbered NumRec and NumP. Serial
                    ' holds NumOut2, Note the parent item's name, Type SolRet, TypeE 'X' and Qty
                    ' NumOut1, while discount, VAT, TVAT and the SolRet column are 0 and Gather is
                    ' false. Both dates are today's date in S_Date format rather than SDate, and
                    ' text values have single quotes doubled.
                    Data_Insert( _
                         "Stock_G", _
                         "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                        NumRec & ", " & NumP & ", '" & Replace(Stock, "'", "''") & "', '" & DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString.Replace("'", "''") & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & _
                        DS.Tables("Stock_A").Rows(0).Item("Code").ToString.Replace("'", "''") & "', '" & DS.Tables("Stock_A").Rows(0).Item("NameA").ToString.Replace("'", "''") & "', '" & NumOut2 & "', '', '" & SName.Replace("'", "''") & "', '" & _
                        DS.Tables("Stock_C").Rows(i).Item("Mensure").ToString.Replace("'", "''") & "', '" & DS.Tables("Stock_C").Rows(i).Item("Color").ToString.Replace("'", "''") & "', '" & Format(Now.Date, S_Date) & "', '" & _
                        Format(Now.Date, S_Date) & "', '" & SolRet & "', 'X', 0, 0, " & NumOut1 & ", " & UPrice & ", " & Total & ", 0, 0, " & Change_To_String(False))

                    ' The listed sales-type names, Arabic and English, raise the out counters, and
                    ' the listed return names lower them. Any other NoInv leaves them unchanged,
                    ' though the on-hand figures are still recomputed and written below.
                    Select Case NoInv
                        Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", _
                        "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                            ' The Send-dependent counters and the value Rased2 move only when Send
                            ' is true, while the U-prefixed counters move on every call. Rased2
                            ' grows by Total times the ratio, so a total of 30 at ratio 0.5 adds
                            ' 15.
                            If Send = True Then
                                Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + Total * MSolM, Users_Digits)
                                Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + Total * MSolM, Users_Digits)
                                Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + NumOut1, Users_Digits)
                                Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + NumOut1, Users_Digits)
                                Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + NumOut2, Users_Digits)
                                Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + NumOut2, Users_Digits)
                            End If
                            Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + NumOut1, Users_Digits)
                            Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + NumOut1, Users_Digits)
                            Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + NumOut2, Users_Digits)
                            Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + NumOut2, Users_Digits)

                        ' Returns mirror the sales case with each addition turned into a
                        ' subtraction, so a returned line reverses the same amounts.
                        Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                            If Send = True Then
                                Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - Total * MSolM, Users_Digits)
                                Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - Total * MSolM, Users_Digits)
                                Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - NumOut1, Users_Digits)
                                Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - NumOut1, Users_Digits)
                                Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - NumOut2, Users_Digits)
                                Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - NumOut2, Users_Digits)
                            End If
                            Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - NumOut1, Users_Digits)
                            Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - NumOut1, Users_Digits)
                            Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - NumOut2, Users_Digits)
                            Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - NumOut2, Users_Digits)
                    End Select
                    ' On-hand quantities are recomputed as in plus opening minus out for both
                    ' units. With NumIn1 20, FNum1 5 and NumOut1 6, NumNow1 becomes 19. The Send
                    ' figures are refreshed only with Send, the U figures on every call.
                    If Send = True Then
                        Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                        Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                        Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                        Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
                    End If
                    Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
                    Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
                    Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
                    Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)

                    ' Writes the adjusted figures back using the same code, BPay, Stock, Mensure
                    ' and Color that Open_Stock_B was given for this component.
                    Call UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, DS.Tables("Stock_C").Rows(i).Item("Mensure").ToString, DS.Tables("Stock_C").Rows(i).Item("Color").ToString)

                    ' NumP is module-level and advances once per written line, so the next Stock_G
                    ' line gets the following Num.
                    NumP += 1
                End If
                ' Both tables are emptied per component so the next iteration's Rows(0) refers to
                ' its own rows. Stock_B is tested first because DS may not hold that table.
                DS.Tables("Stock_A").Clear() : If DS.Tables.Contains("Stock_B") Then DS.Tables("Stock_B").Clear()
            Next

        ElseIf Gather = False And Ok = False Then

            ' On this path the item itself is booked with the caller's Mensure and SColor, with
            ' Qty and Serial as the two quantities and TTotal as the line value. Nothing is
            ' inserted into Stock_G and NumP is unchanged.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)

            If DS.Tables("Stock_A").Rows.Count > 0 Then

                Call Read_Stock_A()
                MSolM = SolM
                Call Open_Stock_B(NumCode, DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, Mensure, SColor)
                If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                    Call Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0).Item("Money").ToString, True)
                    Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & DS.Tables("Stock_A").Rows(0).Item("Money").ToString.Replace("'", "''") & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                    If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                    DS.Tables("Stock_D").Clear()
                End If
                If Users_Check(33) = True Then
                    MSolM = Math.Round(SolM / MSolM, 5)
                Else
                    MSolM = Math.Round(MSolM / SolM, 5)
                End If

                Select Case NoInv
                    Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", _
                    "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                        If Send = True Then
                            ' TTotal here is the value the caller passed in. It is converted with
                            ' the ratio and added to Rased2 as one amount, not multiplied by a
                            ' quantity.
                            Stock_A_Rased2 = Math.Round(Stock_A_Rased2 + TTotal * MSolM, Users_Digits)
                            Stock_B_Rased2 = Math.Round(Stock_B_Rased2 + TTotal * MSolM, Users_Digits)
                            Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 + Qty, Users_Digits)
                            Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 + Qty, Users_Digits)
                            Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 + Serial, Users_Digits)
                            Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 + Serial, Users_Digits)
                        End If
                        Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 + Qty, Users_Digits)
                        Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 + Qty, Users_Digits)
                        Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 + Serial, Users_Digits)
                        Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 + Serial, Users_Digits)

                    Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                        If Send = True Then
                            Stock_A_Rased2 = Math.Round(Stock_A_Rased2 - TTotal * MSolM, Users_Digits)
                            Stock_B_Rased2 = Math.Round(Stock_B_Rased2 - TTotal * MSolM, Users_Digits)
                            Stock_A_NumOut1 = Math.Round(Stock_A_NumOut1 - Qty, Users_Digits)
                            Stock_B_NumOut1 = Math.Round(Stock_B_NumOut1 - Qty, Users_Digits)
                            Stock_A_NumOut2 = Math.Round(Stock_A_NumOut2 - Serial, Users_Digits)
                            Stock_B_NumOut2 = Math.Round(Stock_B_NumOut2 - Serial, Users_Digits)
                        End If
                        Stock_A_UNumOut1 = Math.Round(Stock_A_UNumOut1 - Qty, Users_Digits)
                        Stock_B_UNumOut1 = Math.Round(Stock_B_UNumOut1 - Qty, Users_Digits)
                        Stock_A_UNumOut2 = Math.Round(Stock_A_UNumOut2 - Serial, Users_Digits)
                        Stock_B_UNumOut2 = Math.Round(Stock_B_UNumOut2 - Serial, Users_Digits)
                End Select
                If Send = True Then
                    Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                    Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                    Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                    Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
                End If
                Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
                Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
                Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
                Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)
                Call UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, Mensure, SColor)
            End If
            ' This clear runs whether or not the Stock_A row was found.
            DS.Tables("Stock_A").Clear() : If DS.Tables.Contains("Stock_B") Then DS.Tables("Stock_B").Clear()

        ElseIf Gather = True Then

            ' The Gather path treats the item as received. Sales-type invoices raise the in
            ' counters and the value Rased1, and returns lower them, using the caller's Mensure
            ' and SColor.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumCode, "Stock_A", DS)

            If DS.Tables("Stock_A").Rows.Count > 0 Then
                Call Read_Stock_A()
                MSolM = SolM
                Call Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, Mensure, SColor)

                If DS.Tables("Stock_A").Rows(0).Item("Money").ToString <> Money Then
                    Call Add_Money_To_Stock_D(Money, SDate, NumRec, DS.Tables("Stock_A").Rows(0).Item("Money").ToString, True)
                    Read_To_DataSet("SELECT * FROM [Stock_D] Where [CodeB] = '' And [Money] = '" & DS.Tables("Stock_A").Rows(0).Item("Money").ToString.Replace("'", "''") & "' And [NumInv] = " & NumRec, "Stock_D", DS)
                    If DS.Tables("Stock_D").Rows.Count > 0 Then MSolM = DS.Tables("Stock_D").Rows(0).Item("SolM").ToString
                    DS.Tables("Stock_D").Clear()
                End If

                If Users_Check(33) = True Then
                    MSolM = Math.Round(SolM / MSolM, 5)
                Else
                    MSolM = Math.Round(MSolM / SolM, 5)
                End If

                ' SolM1 is TTotal converted into the item's currency, and SolM2 is TTotal times
                ' Qty in invoice currency. With TTotal 10, ratio 1 and Qty 3 they are 10 and 30.
                SolM1 = Math.Round(TTotal * MSolM, Users_Digits)
                SolM2 = Math.Round(TTotal * Qty, Users_Digits)

                Select Case NoInv
                    Case "مبيعات", "إخراج", "إخراج أمانات", "مبيعات نقدية", "نقاط البيع", _
                    "Sales", "Products Out", "Secretariats Out", "Cash Sales", "POS Cash"
                        If Send = True Then
                            ' Rased1 grows by SolM2 times the ratio, so the example adds 30.
                            Stock_A_Rased1 = Math.Round(Stock_A_Rased1 + SolM2 * MSolM, Users_Digits)
                            Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + SolM2 * MSolM, Users_Digits)
                            Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 + Qty, Users_Digits)
                            Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                            Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 + Serial, Users_Digits)
                            Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Serial, Users_Digits)

                            ' The Pur cost figures are refreshed only for a sales-type invoice
                            ' with Send set and a nonzero SolM1, and returns never touch them.
                            ' Pur01 and Pur02 take the new value, Pur03 keeps the highest seen and
                            ' Pur05 the lowest, with 0 in Pur05 treated as unset.
                            If SolM1 <> 0 Then
                                Pur01 = SolM1
                                Pur02 = SolM1
                                If Pur03 <= SolM1 Then Pur03 = SolM1
                                ' SolM is reused as the divisor for the average: the in-quantity
                                ' after this call plus FNum1 read from the DS row, not
                                ' Stock_A_FNum1. It is ByVal, so the caller's rate is untouched,
                                ' and MSolM was already derived. With Rased1 130, NumIn1 13 and
                                ' FNum1 0, Pur04 is 10, and a zero divisor gives Pur04 0.
                                SolM = Math.Round(Stock_A_NumIn1 + Val(DS.Tables("Stock_A").Rows(0).Item("FNum1").ToString), Users_Digits)
                                If SolM <> 0 Then
                                    Pur04 = Math.Round(Stock_A_Rased1 / SolM, Users_Digits)
                                Else
                                    Pur04 = 0
                                End If
                                ' With SolM1 10, a Pur05 of 12 or 0 becomes 10, while a Pur05 of 8
                                ' stays 8.
                                If Pur05 >= SolM1 Or Pur05 = 0 Then Pur05 = SolM1
                                ' The Pur1x values are the same five figures multiplied by SType.
                                Pur11 = Math.Round(Pur01 * SType, Users_Digits)
                                Pur12 = Math.Round(Pur02 * SType, Users_Digits)
                                Pur13 = Math.Round(Pur03 * SType, Users_Digits)
                                Pur14 = Math.Round(Pur04 * SType, Users_Digits)
                                Pur15 = Math.Round(Pur05 * SType, Users_Digits)
                            End If
                        End If
                        Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 + Qty, Users_Digits)
                        Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
                        Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 + Serial, Users_Digits)
                        Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Serial, Users_Digits)

                    Case "مر.مبيعات", "مر.مبيعات نقدية", "Returned Sales", "Returned Cash Sales", "مر.إخراج", "Returned Out"
                        If Send = True Then
                            Stock_A_Rased1 = Math.Round(Stock_A_Rased1 - SolM2 * MSolM, Users_Digits)
                            Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - SolM2 * MSolM, Users_Digits)
                            Stock_A_NumIn1 = Math.Round(Stock_A_NumIn1 - Qty, Users_Digits)
                            Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                            Stock_A_NumIn2 = Math.Round(Stock_A_NumIn2 - Serial, Users_Digits)
                            Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Serial, Users_Digits)
                        End If
                        Stock_A_UNumIn1 = Math.Round(Stock_A_UNumIn1 - Qty, Users_Digits)
                        Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
                        Stock_A_UNumIn2 = Math.Round(Stock_A_UNumIn2 - Serial, Users_Digits)
                        Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Serial, Users_Digits)
                End Select
                ' As on the other paths, the on-hand figures are recomputed from the updated
                ' counters before being written back.
                If Send = True Then
                    Stock_A_NumNow1 = Math.Round(Stock_A_NumIn1 + Stock_A_FNum1 - Stock_A_NumOut1, Users_Digits)
                    Stock_A_NumNow2 = Math.Round(Stock_A_NumIn2 + Stock_A_FNum2 - Stock_A_NumOut2, Users_Digits)
                    Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                    Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
                End If
                Stock_A_UNumNow1 = Math.Round(Stock_A_UNumIn1 + Stock_A_UFNum1 - Stock_A_UNumOut1, Users_Digits)
                Stock_A_UNumNow2 = Math.Round(Stock_A_UNumIn2 + Stock_A_UFNum2 - Stock_A_UNumOut2, Users_Digits)
                Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
                Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)

                Call UpDate_Stock_A_B(DS.Tables("Stock_A").Rows(0).Item("Code").ToString, BPay, Stock, Mensure, SColor)

            End If
        End If

        ' Empties every table in the shared DS, including Stock_C and any rows left in Stock_A, so
        ' no table filled here survives the call.
        DS.Clear()

    End Sub

End Module
