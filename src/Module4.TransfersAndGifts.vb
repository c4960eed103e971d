' Adjusts stock and invoice data for three jobs: reversing a quantity moved between two stores,
' warning about overdue unpaid invoices before a save, and keeping a free-gift row in sync under a
' sales grid line. All three read rows through Read_To_DataSet into the module-wide DS dataset,
' use its first row, and call DS.Clear before returning, so callers see DS empty afterwards. Stock
' balances pass through the shared Stock_B_ variables: Open_Stock_B loads one store's record into
' them and UpDate_Stock_A_B writes them back, so each load must be saved before the next load.
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Data.OleDb
Imports System.Management
Imports MySql.Data.MySqlClient
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports Microsoft.Win32
Partial Module Module4
    ''' <summary>
    ''' Puts Qty back into store FStock and takes it out of store TStock for item BCode. Unit
    ''' counters (Stock_B_UNum*) always move. The plain counters and the Stock_B_Rased1 value move
    ''' only when Send is True.
    ''' </summary>
    Public Sub Remove_Moving_Items(ByVal Send As Boolean, ByVal BCode As String, ByVal FStock As String, ByVal TStock As String, ByVal Mensure As String, ByVal SColor As String, ByVal SType As String, ByVal Qty As Double, ByVal BPay As String) 'Used in Transfers 
        ' Until error handling is reset further down, a failing step is skipped and the next line
        ' runs.
        On Error Resume Next
        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(BCode, "'", "''") & "'", "Stock_A", DS)
        ' An unknown code writes nothing to either store and only empties DS.
        If DS.Tables("Stock_A").Rows.Count > 0 Then
            Read_Stock_A()
            ' Loads the FStock record for this item, keyed also by BPay, Mensure and SColor, into
            ' the Stock_B_ variables.
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, FStock, Mensure, SColor)
            If Send Then
                ' SType picks the counter: a match with Type1 uses the first set, Type2 the
                ' second. If both names are equal, Type1 wins. If neither matches, only the totals
                ' are recomputed and saved.
                If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                    Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 + Qty, Users_Digits)
                    ' The five NoTK texts select, in order, Pur02 to Pur06 as the unit cost added
                    ' to Stock_B_Rased1. Any other NoTK moves the count but leaves the value
                    ' unchanged.
                    If DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "آخر سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur02), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أعلى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur03), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "وسطي التكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur04), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أدنى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur05), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "سعر تكلفة ثابت" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur06), Users_Digits)
                    End If
                ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                    Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 + Qty, Users_Digits)
                    If DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "آخر سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur12), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أعلى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur13), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "وسطي التكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur14), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أدنى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur15), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "سعر تكلفة ثابت" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 + (Qty * Pur16), Users_Digits)
                    End If
                End If
            End If
            ' The unit counters change whether or not Send is set.
            If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 + Qty, Users_Digits)
            ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 + Qty, Users_Digits)
            End If
            If Send Then
                ' Current balance is incoming plus opening minus outgoing. With NumIn1 10 raised
                ' to 12 by Qty 2, FNum1 5 and NumOut1 3, NumNow1 becomes 12 + 5 - 3 = 14.
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)

            ' The source record must be saved here, before Open_Stock_B loads TStock into the same
            ' Stock_B_ variables. From here on, a failure on either store is raised to the caller.
            On Error GoTo 0
            UpDate_Stock_A_B(BCode, BPay, FStock, Mensure, SColor)
            ' Overwrites the Stock_B_ variables with the TStock record. The item row read at the
            ' start is still in DS, so the same Number is used.
            Open_Stock_B(DS.Tables("Stock_A").Rows(0).Item("Number").ToString, BCode, BPay, TStock, Mensure, SColor)
            ' Mirror of the source step with subtraction, so the two stores change by equal and
            ' opposite amounts.
            If Send Then
                If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                    Stock_B_NumIn1 = Math.Round(Stock_B_NumIn1 - Qty, Users_Digits)
                    If DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "آخر سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur02), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أعلى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur03), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "وسطي التكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur04), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أدنى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur05), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "سعر تكلفة ثابت" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur06), Users_Digits)
                    End If
                ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                    Stock_B_NumIn2 = Math.Round(Stock_B_NumIn2 - Qty, Users_Digits)
                    If DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "آخر سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur12), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أعلى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur13), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "وسطي التكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur14), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "أدنى سعر تكلفة" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur15), Users_Digits)
                    ElseIf DS.Tables("Stock_A").Rows(0).Item("NoTK").ToString = "سعر تكلفة ثابت" Then
                        Stock_B_Rased1 = Math.Round(Stock_B_Rased1 - (Qty * Pur16), Users_Digits)
                    End If
                End If
            End If
            If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                Stock_B_UNumIn1 = Math.Round(Stock_B_UNumIn1 - Qty, Users_Digits)
            ElseIf DS.Tables("Stock_A").Rows(0).Item("Type2").ToString = SType Then
                Stock_B_UNumIn2 = Math.Round(Stock_B_UNumIn2 - Qty, Users_Digits)
            End If
            If Send Then
                Stock_B_NumNow1 = Math.Round(Stock_B_NumIn1 + Stock_B_FNum1 - Stock_B_NumOut1, Users_Digits)
                Stock_B_NumNow2 = Math.Round(Stock_B_NumIn2 + Stock_B_FNum2 - Stock_B_NumOut2, Users_Digits)
            End If
            Stock_B_UNumNow1 = Math.Round(Stock_B_UNumIn1 + Stock_B_UFNum1 - Stock_B_UNumOut1, Users_Digits)
            Stock_B_UNumNow2 = Math.Round(Stock_B_UNumIn2 + Stock_B_UFNum2 - Stock_B_UNumOut2, Users_Digits)

            ' Saves the destination. A failure here raises an error after the source has already
            ' been written.
            UpDate_Stock_A_B(BCode, BPay, TStock, Mensure, SColor)
        End If
        ' Empties every table in the shared dataset, not only Stock_A.
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Returns True when saving may go ahead. It is False only when overdue unpaid invoices exist
    ''' for SCode and the user answers No.
    ''' </summary>
    Public Function Is_Paid(ByVal NoInv As String, ByVal SCode As String) As Boolean
        On Error Resume Next
        ' Only the four invoice kinds, in Arabic or English, are checked. Any other NoInv returns
        ' True without a query. Because of this test, NoInv is one of these fixed texts when it is
        ' put into the SQL.
        If NoInv = "مبيعات" Or NoInv = "مشتريات" Or NoInv = "مر.مبيعات" Or NoInv = "مر.مشتريات" Or _
             NoInv = "Sales" Or NoInv = "Purchases" Or NoInv = "Returned Sales" Or NoInv = "Returned Purchases" Then
            ' An invoice counts when less is paid than its net (SolPay < SolNet) and its due day,
            ' Date plus PayTime days, is before today. For example, dated the 1st with PayTime 10,
            ' it is overdue from the 12th. Each branch writes the day addition and date literal in
            ' its own database's syntax.
            If DatabaseType = DBType.SqlServer Then
                Read_To_DataSet("Select * FROM Stock_F WHERE ([NoInv] = '" & NoInv & "' Or [NoInvE] = '" & NoInv & "') And [Code] = '" & Replace(SCode, "'", "''") & "' And [SolPay] < [SolNet] And DateAdd(D, [PayTime], [Date]) < '" & Format(Now.Date, R_Date) & "'", "Stock_F", DS)
            ElseIf DatabaseType = DBType.Access Then
                Read_To_DataSet("Select * FROM Stock_F WHERE ([NoInv] = '" & NoInv & "' Or [NoInvE] = '" & NoInv & "') And [Code] = '" & Replace(SCode, "'", "''") & "' And [SolPay] < [SolNet] And DateAdd('d', [PayTime], [Date]) < #" & Format(Now.Date, R_Date) & "#", "Stock_F", DS)
            ElseIf DatabaseType = DBType.MySQL Then
                Read_To_DataSet("Select * FROM Stock_F WHERE ([NoInv] = '" & NoInv & "' Or [NoInvE] = '" & NoInv & "') And [Code] = '" & Replace(SCode, "'", "''") & "' And [SolPay] < [SolNet] And DATE_ADD(Date, INTERVAL PayTime DAY) < '" & Format(Now.Date, R_Date) & "'", "Stock_F", DS)
            End If
            ' The row count of overdue invoices is shown in the prompt.
            If DS.Tables("Stock_F").Rows.Count > 0 Then
                If xLang = 0 Then
                    ' xLang 0 shows the Arabic prompt and any other value the English one.
                    ' Answering No leaves the function's default False.
                    If MsgBox("يوجد " & DS.Tables("Stock_F").Rows.Count & " فاتورة لم تسدد، فهل أنت متأكد من الحفظ ؟", MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
                        Is_Paid = True
                    End If
                Else
                    If MsgBox("There are " & DS.Tables("Stock_F").Rows.Count & " invoices not paid, are you sure for save ?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, STitle) = MsgBoxResult.Yes Then
                        Is_Paid = True
                    End If
                End If
            Else
                ' No overdue invoice, so the save is allowed without asking.
                Is_Paid = True
            End If
            DS.Clear()
        Else
            Is_Paid = True
        End If
    End Function
    ''' <summary>
    ''' Inserts, updates or removes a free-item row directly below the grid's current row. This
    ''' follows the sold item's gift rule and customer SCode. NumRec is the invoice being edited, so
    ''' its own saved lines are left out of history sums.
    ''' </summary>
    Public Sub Add_Free_Item(ByVal NumRec As Integer, ByRef DG As DataGridView, ByVal SCode As String)
        On Error Resume Next
        Dim Gift As Boolean, Ex As Boolean = True
        Dim NewQT As Double, Gift1 As Double
        With DG
            Dim CurRow As Integer = .CurrentRow.Index
            ' Column 2 holds the item code. Column 8 holds the quantity and column 9 the unit
            ' name.
            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(Convert.ToString(.Item(2, CurRow).Value), "'", "''") & "'", "Stock_A", DS)
            ' TypeG2 is the unit whose sale earns the gift. TypeG1 is the unit in which the gift
            ' is given.
            Dim SType As String = DS.Tables("Stock_A").Rows(0).Item("TypeG1").ToString
            Dim SType2 As String = DS.Tables("Stock_A").Rows(0).Item("TypeG2").ToString

            ' NumG is the gift item's Number, NumT the quantity per gift step, and SGift the gift
            ' quantity per step.
            Dim NumG As Integer = Val(DS.Tables("Stock_A").Rows(0).Item("NumG").ToString)
            Dim NumT As Double = Val(DS.Tables("Stock_A").Rows(0).Item("NumT").ToString)
            Dim SGift As Double = Val(DS.Tables("Stock_A").Rows(0).Item("Gift").ToString)

            ' Shap matches sale-type invoice kinds and Shap2 their returns. Together they give net
            ' sales from history.
            Dim Shap As String = "(NoInv = 'مبيعات' Or NoInv = 'مبيعات نقدية' Or NoInv = 'إخراج' Or NoInv = 'نقاط البيع')"
            Dim Shap2 As String = "(NoInv = 'مر.مبيعات' Or NoInv = 'مر.مبيعات نقدية' Or NoInv = 'مر.إخراج')"
            ' Emptied so that Rows(0) after the next read is the gift item, not the sold item.
            DS.Tables("Stock_A").Clear()
            ' Nothing happens without a gift item, a gift amount, and the row being sold in the
            ' triggering unit.
            If (NumG <> 0 And SGift <> 0) And SType2 = .Item(9, CurRow).Value Then
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Number] = " & NumG, "Stock_A", DS)
                If DS.Tables("Stock_A").Rows.Count = 0 Then DS.Clear() : Exit Sub
                ' If the next row already holds the gift item, it is reused instead of inserting a
                ' new one (Ex False).
                If .Item(2, (CurRow + 1)).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString Then Ex = False
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(SCode, "'", "''") & "'", "ACC_A", DS)
                ' The customer's Gift flag switches to cumulative counting across earlier
                ' invoices.
                If DS.Tables("ACC_A").Rows.Count > 0 Then Gift = DS.Tables("ACC_A").Rows(0).Item("Gift").ToString Else Gift = False
                If Gift Then
                    Gift = False
                    ' Starts from this line's quantity. Priced past sales are then added and
                    ' priced returns subtracted.
                    NewQT = Val(.Item(8, CurRow).Value)
                    Gift1 = 0
                    Read_To_DataSet("Select Sum([Qty]) AS Exp1 FROM Stock_F_G Where [Code] = '" & Replace(SCode, "'", "''") & "' And [G_Code] = '" & Replace(Convert.ToString(.Item(2, CurRow).Value), "'", "''") & "' And " & Shap & " And [Type] = '" & SType2 & "' And [UPrice] <" & "> 0 And [Number] <> " & NumRec, "Stock_F_G", DS)
                    ' A sum over no rows comes back as a null, which Val turns into 0.
                    If DS.Tables("Stock_F_G").Rows.Count > 0 Then NewQT += Val(DS.Tables("Stock_F_G").Rows(0).Item("Exp1").ToString)
                    ' Each sum table is emptied so the next read's Rows(0) is its own total.
                    DS.Tables("Stock_F_G").Clear()
                    Read_To_DataSet("Select Sum([Qty]) AS Exp1 FROM Stock_F_G Where [Code] = '" & Replace(SCode, "'", "''") & "' And [G_Code] = '" & Replace(Convert.ToString(.Item(2, CurRow).Value), "'", "''") & "' And " & Shap2 & " And [Type] = '" & SType2 & "' And [UPrice] <" & "> 0 And [Number] <> " & NumRec, "Stock_F_G", DS)
                    If DS.Tables("Stock_F_G").Rows.Count > 0 Then NewQT -= Val(DS.Tables("Stock_F_G").Rows(0).Item("Exp1").ToString)
                    DS.Tables("Stock_F_G").Clear()
                    ' Gift1 is the gift quantity already given: zero-priced sale lines of the gift
                    ' item in the gift unit.
                    Read_To_DataSet("Select Sum([Qty]) AS Exp1 FROM Stock_F_G Where [Code] = '" & Replace(SCode, "'", "''") & "' And [G_Code] = '" & DS.Tables("Stock_A").Rows(0).Item("Code").ToString & "' And " & Shap & " And [Type] = '" & SType & "' And [UPrice] = 0 And [Number] <> " & NumRec, "Stock_F_G", DS)
                    If DS.Tables("Stock_F_G").Rows.Count > 0 Then Gift1 = Val(DS.Tables("Stock_F_G").Rows(0).Item("Exp1").ToString)
                    DS.Tables("Stock_F_G").Clear()
                    ' Only whole multiples of NumT count, so 27.6 of 10 gives 2.
                    NewQT = Math.Floor(NewQT / NumT)
                    ' With NumT 10 and SGift 1, suppose 7 units are sold now and 18 before, 5 were
                    ' returned and 1 was already given. Then 20 / 10 = 2, and 2 * 1 - 1 = 1 free
                    ' unit.
                    NewQT = Math.Round(NewQT * SGift - Gift1, Users_Digits)
                    If NewQT > 0 Then Gift = True
                Else
                    ' Without the customer flag, only this line counts. For example, 25 units with
                    ' NumT 10 and SGift 2 give Floor(25 / 10) * 2 = 4.
                    If Val(.Item(8, CurRow).Value) >= NumT And .Item(9, CurRow).Value = SType2 Then
                        ' The unit test repeats the outer condition, so here only the NumT
                        ' threshold decides.
                        NewQT = Math.Floor(Val(.Item(8, CurRow).Value) / NumT)
                        NewQT = Math.Round(NewQT * SGift, Users_Digits)
                        Gift = True
                    End If
                End If
                If Gift Then
                    ' A new empty row is placed under the sold line. When reused, the existing row
                    ' is overwritten. Column 5 is not set, so a reused row keeps its earlier value
                    ' there.
                    If Ex Then DG.Rows.Insert(CurRow + 1, New Object() {})
                    .Item(0, (CurRow + 1)).Value = .Item(0, CurRow).Value
                    .Item(1, (CurRow + 1)).Value = DS.Tables("Stock_A").Rows(0).Item("SGroup").ToString
                    .Item(2, (CurRow + 1)).Value = DS.Tables("Stock_A").Rows(0).Item("Code").ToString
                    .Item(3, (CurRow + 1)).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    ' The gift item's serial follows whichever of its units matches the gift unit.
                    ' Serial2 is used when Type1 does not match.
                    If DS.Tables("Stock_A").Rows(0).Item("Type1").ToString = SType Then
                        .Item(4, (CurRow + 1)).Value = DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString
                    Else
                        .Item(4, (CurRow + 1)).Value = DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString
                    End If
                    .Item(6, (CurRow + 1)).Value = DS.Tables("Stock_A").Rows(0).Item("Mensure").ToString
                    .Item(7, (CurRow + 1)).Value = DS.Tables("Stock_A").Rows(0).Item("Color").ToString
                    .Item(8, (CurRow + 1)).Value = NewQT
                    .Item(9, (CurRow + 1)).Value = SType

                    ' Moves the focus back to the sold line's quantity cell after the row is
                    ' added.
                    .CurrentCell = .Rows(CurRow).Cells(8)

                Else
                    ' When no gift is due any more, an existing gift row below is removed so the
                    ' grid matches the rule.
                    If Ex = False Then
                        .Rows.RemoveAt(CurRow + 1)
                        .CurrentCell = .Rows(CurRow).Cells(8)
                    End If
                End If
            End If
            ' Every path that gets past the item lookup ends here and leaves the shared dataset
            ' empty.
            DS.Clear()
        End With
    End Sub
End Module
