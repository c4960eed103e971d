' Saves the entry voucher shown on the form into the stock and journal tables. It first calls
' RemoveItemsAndAccountsBalance with the current record numbers to set SolPay. It then makes sure
' a Stock_F header row (NumRec) and an ACC_D journal row (NumQ) exist. Next it walks the item grid
' DG, then the account grid DG2, writing Stock_G and ACC_E detail rows keyed by those numbers.
' Only after both loops are the two header rows updated, because Stock_F needs the S_Ret total
' gathered in the item loop. Sql_Quote prepares grid and text values placed inside quoted SQL
' literals.
Partial Public Class FrmSNA14
    Inherits System.Windows.Forms.Form

    Private Sub SS_Save()

        ' A failing statement stops the save and is shown; the steps before it stay written.
        On Error GoTo SS_Save_Err

        ' The wait cursor is put back both after a normal finish and in the error handler.
        Me.Cursor = Cursors.WaitCursor

        Dim TNumIA As Integer
        Dim STaxT As String = ""
        Dim SA As String = ""

        Dim SDate1 As String = "", SDate2 As String = ""

        ' S_Inv holds each item row's share of the extra costs and is later reused as the exchange
        ' rate of each account row. S_Inve is passed to the balance routine, and its value after
        ' that call is summed into S_Ret.
        Dim S_Inv As Double, S_Inve As Double, S_Ret As Double

        Dim I As Integer

        'هذا لإدخال الصف الأساسي
        SolPay.Text = RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))
        SolPay.Text = Val(SolPay.Text) + Val(SolD.Text)

        ' A zero NumRec marks a voucher not yet stored. Read_NumB_Stock_F is called for NoInv with
        ' NumB, and Add_Rec_Empty's return becomes NumRec. NumRec keys every Stock_G, Stock_D and
        ' Stock_F write below.
        If NumRec = 0 Then
            Call Read_NumB_Stock_F(NoInv, NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        ' Same step for the journal header: Read_NumB_ACC_D is called with ACC_D_NumB, and
        ' Add_Rec_Empty's return becomes NumQ, the key of the ACC_E lines. SDate2 is passed here
        ' before the item loop sets it.
        If NumQ = 0 Then
            Call Read_NumB_ACC_D(NoInv, ACC_D_NumB, SDate2)
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If

        S_Ret = 0

        'الحركة
        NumP = 1

        With DG
            For I = 0 To .RowCount - 1
                ' Column 2 holds the item code. A row with an empty code writes nothing and does
                ' not advance NumP.
                If .Item(2, I).Value <> "" Then
                    ' An item code not found in Stock_A is created on the spot. Its Stock_V entry
                    ' (by column 0) and Stock_W entry (by column 1) are also created when missing.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Quote(.Item(2, I).Value) & "'", "Stock_A", DS)

                    'اضافة مادة جديدة
                    If DS.Tables("Stock_A").Rows.Count = 0 Then

                        DS.Tables("Stock_A").Clear()
                        ' A new Stock_V row gets its code from Read_SCode_Stock. Its name is then
                        ' set on the empty row that Add_Rec_Empty returned.
                        Call Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Sql_Quote(.Item(0, I).Value) & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            SA = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Call Data_UpDate("Stock_V", "[Code] = '" & SA & "', [Name] = '" & Sql_Quote(.Item(0, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        End If
                        DS.Tables("Stock_V").Clear()

                        ' SA and T_NumRec end up holding the group's code and number, whether the
                        ' Stock_W row was found or newly added.
                        Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Sql_Quote(.Item(1, I).Value) & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            SA = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Call Data_UpDate("Stock_W", "[Code] = '" & SA & "', [Name] = '" & Sql_Quote(.Item(1, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        Else
                            SA = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                            T_NumRec = CInt(DS.Tables("Stock_W").Rows(0).Item("Number").ToString)
                        End If
                        DS.Tables("Stock_W").Clear()

                        ' The new Stock_A row is filled from two grid layouts. With
                        ' Users_Check(11), measure and colour come from columns 6 and 7 and Type1
                        ' from column 9. Without it, they come from columns 5 and 6 and Type1 is
                        ' not set.
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        If Users_Check(11) = True Then
                            Call Data_UpDate("Stock_A", "[Code] = '" & Sql_Quote(.Item(2, I).Value) & "', " & _
                                            "[NameA] = '" & Sql_Quote(.Item(3, I).Value) & "', " & _
                                            "[SGroup] = '" & Sql_Quote(.Item(1, I).Value) & "', " & _
                                            "[Mensure] = '" & Sql_Quote(.Item(6, I).Value) & "', " & _
                                            "[Color] = '" & Sql_Quote(.Item(7, I).Value) & "', " & _
                                            "[Money] = '" & Sql_Quote(SMoney.Text) & "', " & _
                                            "[RMoney] = '" & Sql_Quote(RMoney.Text) & "', " & _
                                            "[Type1] = '" & Sql_Quote(.Item(9, I).Value) & "', " & _
                                            "[Serial1] = '" & Sql_Quote(.Item(4, I).Value) & "'", " Where [Number] = " & tNumInv)
                        Else
                            Call Data_UpDate("Stock_A", "[Code] = '" & Sql_Quote(.Item(2, I).Value) & "', " & _
                                             "[NameA] = '" & Sql_Quote(.Item(3, I).Value) & "', " & _
                                             "[SGroup] = '" & Sql_Quote(.Item(1, I).Value) & "', " & _
                                             "[Mensure] = '" & Sql_Quote(.Item(5, I).Value) & "', " & _
                                             "[Color] = '" & Sql_Quote(.Item(6, I).Value) & "', " & _
                                             "[Money] = '" & Sql_Quote(SMoney.Text) & "', " & _
                                             "[RMoney] = '" & Sql_Quote(RMoney.Text) & "', " & _
                                             "[Serial1] = '" & Sql_Quote(.Item(4, I).Value) & "'", " Where [Number] = " & tNumInv)
                        End If
                        ' The item is read again so the steps below find it in Rows(0), for
                        ' Number, NameA, Gather, Serial1, Serial2 and Type2.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Quote(.Item(2, I).Value) & "'", "Stock_A", DS)
                    End If
                    'انهاء اضافة مادة جديدة

                    If .Item(16, I).Value = "" Then SDate1 = Format(SDate.Value, S_Date) Else SDate1 = Format(CDate(.Item(16, I).Value), S_Date)

                    If .Item(17, I).Value = "" Then SDate2 = Format(SDate.Value, S_Date) Else SDate2 = Format(CDate(.Item(17, I).Value), S_Date)

                    ' The cost difference SolOther − SolH is spread over the rows in proportion to
                    ' each row total in column 13. For example, row 200 of Total 1000 with 60 − 10
                    ' gives 200 × 50 / 1000 = 10, rounded to Users_Digits. A zero Total gives 0
                    ' and avoids a division by zero.
                    If Val(Total.Text) <> 0 Then
                        S_Inv = Math.Round(Val(.Item(13, I).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        S_Inv = 0
                    End If

                    ' Unless column 1 holds "*", the name column 3 is overwritten with the stored
                    ' NameA. That stored name is what reaches Stock_G.
                    If .Item(1, I).Value <> "*" Then .Item(3, I).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString

                    ' The column layout depends on Users_Check(11). With it: serial 5, measure 6,
                    ' colour 7, quantity 8, type 9. Without it: measure 5, colour 6, serial 7,
                    ' type 8, quantity 9. In both, price is 12 and total 13.
                    If Users_Check(11) = True Then
                        Call Add_Items_Balance(NoInv, SMoney.Text, SolM.Text, S_Inv, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), S_Inve, NumRec, SDate.Value, Pay.Text)
                        S_Ret = Math.Round(S_Ret + S_Inve, Users_Digits)

                        ' Each Stock_G line is keyed by NumRec and NumP, and its NumCode is the
                        ' item's Stock_A Number. It stores discount, VAT and TVAT from columns 10,
                        ' 11 and 14, S_Inve as SolRet, and the item's Gather flag.
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                                         "" & NumRec & ", " & NumP & ", '" & Sql_Quote(.Item(0, I).Value) & "', '" & Sql_Quote(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Quote(.Item(2, I).Value) & "', '" & Sql_Quote(.Item(3, I).Value) & "', '" & Sql_Quote(.Item(5, I).Value) & "', '" & Sql_Quote(.Item(4, I).Value) & "', '" & Sql_Quote(.Item(15, I).Value) & "', '" & Sql_Quote(.Item(6, I).Value) & "'" & ", '" & Sql_Quote(.Item(7, I).Value) & "', '" & SDate1 & "', '" & SDate2 & "', '" & Sql_Quote(.Item(9, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & S_Inve & ", " & Change_To_String(CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)))

                        ' A Stock_D price record is added only when the unit price in column 12 is
                        ' nonzero. In this layout its Type comes from column 9.
                        If Val(.Item(12, I).Value) <> 0 Then
                            Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]",
                                             "" & NumRec & ", '" & Sql_Quote(SCode.Text) & "', '" & Sql_Quote(.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & Sql_Quote(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & Sql_Quote(.Item(9, I).Value) & "'")
                        End If
                    Else
                        ' This is the second layout. The Stock_D record below takes its Type from
                        ' the item's Type1, because this grid stores Type in column 8.
                        Call Add_Items_Balance11(NoInv, SMoney.Text, SolM.Text, S_Inv, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), S_Inve, NumRec, SDate.Value, Pay.Text)
                        S_Ret = Math.Round(S_Ret + S_Inve, Users_Digits)
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                                         "" & NumRec & ", " & NumP & ", '" & Sql_Quote(.Item(0, I).Value) & "', '" & Sql_Quote(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Quote(.Item(2, I).Value) & "', '" & Sql_Quote(.Item(3, I).Value) & "', '" & Val(.Item(7, I).Value) & "'," & " '" & Sql_Quote(.Item(4, I).Value) & "', '" & Sql_Quote(.Item(15, I).Value) & "', '" & Sql_Quote(.Item(5, I).Value) & "', '" & Sql_Quote(.Item(6, I).Value) & "', '" & SDate1 & "', '" & SDate2 & "', '" & Val(.Item(8, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & ", " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & S_Inve & ", " & Change_To_String(CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)))

                        If Val(.Item(12, I).Value) <> 0 Then
                            Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]",
                                             "" & NumRec & ", '" & Sql_Quote(SCode.Text) & "', '" & Sql_Quote(.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & Sql_Quote(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & Sql_Quote(DS.Tables("Stock_A").Rows(0).Item("Type1").ToString) & "'")
                        End If
                    End If

                    ' A serial in column 4 that matches neither of the item's stored serials is
                    ' recorded once in Stock_C, looked up by Color and Code. Type is '1' only
                    ' under Users_Check(11) when the row type equals the item's Type2; otherwise
                    ' it is '0'.
                    If (.Item(4, I).Value <> "") And (.Item(4, I).Value <> DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString) And (.Item(4, I).Value <> DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString) Then
                        Call Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Sql_Quote(.Item(4, I).Value) & "' And [Code] = '" & Sql_Quote(.Item(2, I).Value) & "'", "Stock_C", DS)
                        If DS.Tables("Stock_C").Rows.Count = 0 Then
                            If Users_Check(11) = True And .Item(9, I).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                                Call Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]",
                                                "" & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", 0, '" & Sql_Quote(.Item(2, I).Value) & "', '" & Sql_Quote(.Item(3, I).Value) & "', '', '" & Sql_Quote(.Item(4, I).Value) & "', '1', 0, '', 0, 0")
                            Else
                                Call Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]",
                                                "" & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", 0, '" & Sql_Quote(.Item(2, I).Value) & "', '" & Sql_Quote(.Item(3, I).Value) & "', '', '" & Sql_Quote(.Item(4, I).Value) & "', '0', 0, '', 0, 0")
                            End If
                        End If
                        DS.Tables("Stock_C").Clear()
                    End If

                    ' Clearing the item table before the next row leaves it holding only what that
                    ' row's lookup returns.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1

                    ' A True PassGo after the balance call shows a warning that the item's
                    ' quantity is negative. The save still goes on.
                    If PassGo = True Then MsgBox("كمية المادة " & .Item(2, I).Value & " - " & .Item(3, I).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With

        'تخزين الحسابات
        J = 1
        ' J numbers the ACC_E lines in grid order, counting only rows with an account code in
        ' column 2.
        With DG2
            For I = 0 To .RowCount - 1
                If .Item(2, I).Value <> "" Then
                    ' Column 11 receives the account's ACC_A Number, or 0 when the code is
                    ' unknown. It is saved as NumCode.
                    Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Sql_Quote(.Item(2, I).Value) & "'", "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        .Item(11, I).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Else
                        .Item(11, I).Value = 0
                    End If

                    ' Column 9 becomes NumRec when the reference in column 5 is filled, and 0
                    ' otherwise. It is then saved as the line's NumInv.
                    If Trim(.Item(5, I).Value) = "" Then
                        .Item(9, I).Value = 0
                    End If

                    If Trim(.Item(5, I).Value) <> "" Then
                        .Item(9, I).Value = NumRec
                    End If

                    ' A row with no currency, or the voucher's currency, takes the voucher rate
                    ' SolM and RMoney, and RMoney is written back to column 8. Any other currency
                    ' uses the row's own rate in column 7 and column 8.
                    If (.Item(6, I).Value = "") Or (.Item(6, I).Value = SMoney.Text) Then
                        S_Inv = SolM.Text
                        SA = SMoney.Text
                        STaxT = RMoney.Text
                        .Item(8, I).Value = STaxT
                    Else
                        S_Inv = CDbl(.Item(7, I).Value)
                        SA = .Item(6, I).Value
                        STaxT = .Item(8, I).Value
                    End If

                    ' When no RMoney is known, it is taken from ACC_Y for that currency, and stays
                    ' empty when ACC_Y has no row for it.
                    If STaxT = "" Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & Sql_Quote(SA) & "'", "ACC_Y", DS)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then STaxT = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                    End If

                    ' The journal line is keyed by NumQ and J. Debit comes from column 0, credit
                    ' from column 1, note from column 4, SNumInv from column 10 and SNumDoc from
                    ' column 5, while NumDoc is fixed at 0.
                    Call Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]",
                                    "" & NumQ & ", " & J & ", '" & Sql_Quote(SA) & "', '" & Sql_Quote(STaxT) & "', " & S_Inv & ", " & Val(.Item(11, I).Value) & ", '" & Sql_Quote(.Item(2, I).Value) & "', '" & Sql_Quote(.Item(3, I).Value) & "', " & Val(.Item(0, I).Value) & ", " & Val(.Item(1, I).Value) & ", '" & Sql_Quote(.Item(4, I).Value) & "', " & Change_To_String(False) & ", 'فواتير مواد', " & Val(.Item(10, I).Value) & ", '" & Sql_Quote(.Item(5, I).Value) & "', " & Val(.Item(9, I).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'")

                    ' Only a posted voucher calls Make_HR, with the debit amount when column 0 is
                    ' nonzero and the credit amount otherwise. A negative result shows a warning
                    ' that the account went past its assigned credit, and the save still goes on.
                    If Send = True Then
                        If Val(.Item(0, I).Value) <> 0 Then
                            If Make_HR(Val(.Item(0, I).Value), S_Inv, SA, True, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(2, I).Value & " - " & .Item(3, I).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        Else
                            If Make_HR(Val(.Item(1, I).Value), S_Inv, SA, False, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(2, I).Value & " - " & .Item(3, I).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        End If
                    End If
                    J = J + 1
                    ' DS.Clear empties every table, so the next account row starts with no ACC_A
                    ' or ACC_Y rows.
                    DS.Clear()
                End If
            Next
        End With

        ' SA is emptied because it is inserted into the Stock_F update just before SSendE, where
        ' it then adds nothing.
        SA = ""
        ' STaxT now holds the posted or unposted label. The ACC_D header receives it as SSend,
        ' with Code 7, Audit False and the Maden, Daen and Betwen totals.
        If Send = True Then STaxT = "مرحل" Else STaxT = "غير مرحل"

        'موافقة مؤقتة
        Call Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Code] = 7, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & Sql_Quote(NumInv.Text) & "', [NumInv] = " & NumRec & ", " & _
                         "[NoInv] = '" & NoInv & "', [NoInvE] = '" & To_English(NoInv) & "', [Maden] = " & Maden & ", [Daen] = " & Daen & ", [Betwen] = " & Betwen & ", " & _
                         "[Money] = '" & Sql_Quote(SMoney.Text) & "', [RMoney] = '" & Sql_Quote(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", " & _
                         "[Note] = '" & Sql_Quote(Note.Text) & "', [Audit] = " & Change_To_String(False) & ", [SP] = " & Change_To_String(SP.Checked) & ", [Send] = " & Change_To_String(Send) & ", " & _
                         "[SSend] = '" & STaxT & "', [SSendE] = '" & To_English(STaxT) & "', [UserName] = '" & Sql_Quote(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ)

        ' The Stock_F header links back to the journal through NumRec = NumQ. It stores the S_Ret
        ' total from the item loop and fixes CodeInv at 2 and CPay at 0.
        Call Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', " & _
                         "[NumInv] = '" & Sql_Quote(NumInv.Text) & "', [NumOrder] = '" & Sql_Quote(NumOrder.Text) & "', [NumRec] = " & NumQ & ", [CPay] = 0, " & _
                         "[NoInv] = '" & NoInv & "', [NoInvE] = '" & To_English(NoInv) & "', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolOther] = " & Val(SolOther.Text) & ", [SolD] = " & Val(SolD.Text) & ", [SolPay] = " & Val(SolPay.Text) & ", [SolRet] = " & S_Ret & ", [MVAT] = " & MVAT & ", [Discount] = " & Val(Discount.Text) & ", " & _
                         "[Money] = '" & Sql_Quote(SMoney.Text) & "', [RMoney] = '" & Sql_Quote(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", " & _
                         "[NumCode] = " & NumCode & ", [Code] = '" & Sql_Quote(SCode.Text) & "', [Name] = '" & Sql_Quote(SName.Text) & "', [Customer] = '" & Sql_Quote(Customer.Text) & "', [TSale] = '" & Sql_Quote(TSale.Text) & "', [TSaleE] = '" & Sql_Quote(To_English(TSale.Text)) & "', [Pay] = '" & Sql_Quote(Pay.Text) & "', [TPay] = '" & Sql_Quote(TPay.Text) & "', [TPayE] = '" & Sql_Quote(To_English(TPay.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [Note] = '" & Sql_Quote(Note.Text) & "', [SalesMan] = '" & Sql_Quote(SalesMan.Text) & "', " & _
                         "[Audit] = " & Change_To_String(Audit.Checked) & ", [SP] = " & Change_To_String(SP.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & STaxT & "', " & SA & "[SSendE] = '" & To_English(STaxT) & "', [UserName] = '" & Sql_Quote(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        'تحديث الدفعات
        Call Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", [Code] = '" & Sql_Quote(SCode.Text) & "', [Name] = '" & Sql_Quote(SName.Text) & "', [SNumDoc] = '" & Sql_Quote(NumInv.Text) & "'", " Where [NumDoc] = " & NumRec)

        ' The ACC_E rows whose NumDoc equals this voucher were just given its customer and number.
        ' Each of their Number values is now used as an ACC_D key to set Audit False.
        Call Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        For TNumIA = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Call Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(TNumIA).Item("Number").ToString)
        Next
        DS.Clear()

        'تأكيد اضافي للحسابات
        Majed()

        Me.Cursor = Cursors.Default

        ' The title shows the user and NumB, the voucher's number.
        Me.Text = "مذكرة إدخال المواد / " & Users_UserName & " - " & NumB
        Exit Sub
' Any failure jumps here. Rows already written stay, the error text is shown, and Ok is set to
' False.
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Turns a DBNull into an empty string and doubles each single quote, so "it's" becomes "it''s"
    ''' inside a quoted SQL literal.
    ''' </summary>
    Private Function Sql_Quote(ByVal Value As Object) As String
        If IsDBNull(Value) Then Return ""
        Return Replace(CStr(Value), "'", "''")
    End Function

End Class
