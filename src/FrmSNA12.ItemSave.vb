' Saves the invoice on the form: item lines from DG become stock records, account lines from DG2
' become journal entries, and then the two header records are updated. When NumRec or NumQ is 0 an
' empty Stock_F or ACC_D record is added first, and every later insert and update is keyed to
' those numbers. Item codes missing from Stock_A are created during the save along with their
' stock and group names. Each line also receives a share of SolOther minus SolH, and the per-line
' TmpR values are summed into X, which is stored as SolRet. SqlLiteral quotes the text values
' placed into the generated SQL.
Partial Public Class FrmSNA12
    Inherits System.Windows.Forms.Form

    Private Sub SS_Save()
        ' A failing statement stops the save and is shown; the earlier inserts and updates stay in
        ' place, as nothing below rolls them back.
        On Error GoTo SS_Save_Err
        Cursor = Cursors.WaitCursor
        ' T2 and T3 carry the second currency and currency of each account line, T3 later the
        ' posting-state text; T4 and T5 are reused for a new code and then for the two line dates.
        Dim T2 As String = "", T3 As String = ""
        Dim T4 As String = "", T5 As String = ""
        Dim X As Double
        Dim Tmp As Double, TmpR As Double, I As Integer
        Dim TP1 As String
        ' RemoveItemsAndAccountsBalance runs before anything is written, with the current record
        ' numbers and paid amount (zeros for a new invoice); its result plus SolD becomes the
        ' SolPay stored in Stock_F.
        SolPay.Text = RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))
        SolPay.Text = Val(SolPay.Text) + Val(SolD.Text)
        ' A zero NumRec means no Stock_F record exists yet: NumB is read and an empty record is
        ' added, and its number becomes the key for the Stock_G and Stock_D inserts and the final
        ' update.
        If NumRec = 0 Then
            Read_NumB_Stock_F("0", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        ' The same for the journal header in ACC_D; NumQ later goes into every ACC_E row's Number
        ' and into Stock_F.NumRec, linking the two headers.
        If NumQ = 0 Then
            Read_NumB_ACC_D(NoInv, ACC_D_NumB, T5)
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If
        ' X totals the per-line TmpR values for Stock_F.SolRet; NumP numbers this invoice's
        ' Stock_G lines from 1.
        X = 0
        NumP = 1
        With DG
            For I = 0 To .RowCount - 1
                ' Rows without a code are skipped and use no NumP.
                If .Item(2, I).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlLiteral(.Item(2, I).Value) & "'", "Stock_A", DS)
                    ' Unknown code: the item is created before its line is saved. Its stock name
                    ' is added to Stock_V if absent, its group name to Stock_W if absent, and a
                    ' new Stock_A record gets code, name, group, measure, colour, currencies and
                    ' serial, plus Type1 in the Users_Check(11) layout.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlLiteral(.Item(0, I).Value) & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T4 = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & SqlLiteral(T4) & "', [Name] = '" & SqlLiteral(.Item(0, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        End If
                        DS.Tables("Stock_V").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlLiteral(.Item(1, I).Value) & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            T4 = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & SqlLiteral(T4) & "', [Name] = '" & SqlLiteral(.Item(1, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        Else
                            T4 = DS.Tables("Stock_W").Rows(0)("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        If Users_Check(11) Then
                            Data_UpDate("Stock_A", "[Code] = '" & SqlLiteral(.Item(2, I).Value) & "', " & "[NameA] = '" & SqlLiteral(.Item(3, I).Value) & "', " & "[SGroup] = '" & SqlLiteral(.Item(1, I).Value) & "', " & "[Mensure] = '" & SqlLiteral(.Item(6, I).Value) & "', " & "[Color] = '" & SqlLiteral(.Item(7, I).Value) & "', " & "[Money] = '" & SqlLiteral(SMoney.Text) & "', " & "[RMoney] = '" & SqlLiteral(RMoney.Text) & "', " & "[Type1] = '" & SqlLiteral(.Item(9, I).Value) & "', " & "[Serial1] = '" & SqlLiteral(.Item(4, I).Value) & "'", " Where [Number] = " & tNumInv)
                        Else
                            Data_UpDate("Stock_A", "[Code] = '" & SqlLiteral(.Item(2, I).Value) & "', " & "[NameA] = '" & SqlLiteral(.Item(3, I).Value) & "', " & "[SGroup] = '" & SqlLiteral(.Item(1, I).Value) & "', " & "[Mensure] = '" & SqlLiteral(.Item(5, I).Value) & "', " & "[Color] = '" & SqlLiteral(.Item(6, I).Value) & "', " & "[Money] = '" & SqlLiteral(SMoney.Text) & "', " & "[RMoney] = '" & SqlLiteral(RMoney.Text) & "', " & "[Serial1] = '" & SqlLiteral(.Item(4, I).Value) & "'", " Where [Number] = " & tNumInv)
                        End If
                        ' Reading by code again puts the new item at Rows(0), which every
                        ' statement below reads.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlLiteral(.Item(2, I).Value) & "'", "Stock_A", DS)
                    End If
                    ' Line dates come from columns 16 and 17; a blank cell falls back to the
                    ' invoice date SDate.
                    If .Item(16, I).Value = "" Then
                        T4 = Format(SDate.Value, S_Date)
                    Else
                        T4 = Format(CDate(.Item(16, I).Value), S_Date)
                    End If
                    If .Item(17, I).Value = "" Then
                        T5 = Format(SDate.Value, S_Date)
                    Else
                        T5 = Format(CDate(.Item(17, I).Value), S_Date)
                    End If
                    ' Tmp spreads SolOther minus SolH over the lines in proportion to column 13
                    ' against Total: a line of 200 in a Total of 1000, with SolOther 50 and SolH
                    ' 10, gets 200 × 40 / 1000 = 8. A zero Total gives 0 instead of dividing by
                    ' zero.
                    If Val(Total.Text) <> 0 Then
                        Tmp = Math.Round(Val(.Item(13, I).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        Tmp = 0
                    End If
                    ' The name is refreshed from Stock_A unless the group cell holds a star.
                    If .Item(1, I).Value <> "*" Then .Item(3, I).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    ' For a Gather item the order is fixed: a first helper call with False, a
                    ' Stock_G line marked X in TypeE, then a second call with True. NumP is
                    ' advanced so the row's own line below takes the next number.
                    If CBool(DS.Tables("Stock_A").Rows(0)("Gather").ToString) Then
                        If Users_Check(11) Then
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, I).Value, "", "", "", Val(.Item(8, I).Value), False, TmpR, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, I).Value, "", "", Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), False, TmpR, True, SDate.Value, Pay.Text)
                        End If
                        ' TmpR, as it stands after the first call, is made per unit by dividing by
                        ' the quantity (column 8, or column 9 in the other layout): 120 over 4
                        ' gives 30, and a zero quantity gives 0.
                        If Val(.Item(8, I).Value) <> 0 And Users_Check(11) Then
                            TmpR = Math.Round(TmpR / Val(.Item(8, I).Value), Users_Digits)
                        ElseIf Val(.Item(9, I).Value) <> 0 And Users_Check(11) = False Then
                            TmpR = Math.Round(TmpR / Val(.Item(9, I).Value), Users_Digits)
                        Else
                            TmpR = 0
                        End If
                        If Users_Check(11) Then
                            ' The X line stores the per-unit TmpR as UPrice and quantity × TmpR as
                            ' Total, with zero Discount, VAT, TVAT and SolRet and Gather True.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], " & "SGroup , [NumCode], [Code], [Name], [Serial], " & "[BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], " & "[TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], " & "[SolRet], [Gather]", "" & NumRec & ", " & NumP & ", " & "'" & SqlLiteral(.Item(0, I).Value) & "', " & "'" & SqlLiteral(.Item(1, I).Value) & "', " & "" & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", " & "'" & SqlLiteral(.Item(2, I).Value) & "', " & "'" & SqlLiteral(.Item(3, I).Value) & "', " & "'" & SqlLiteral(.Item(5, I).Value) & "', " & "'" & SqlLiteral(.Item(4, I).Value) & "', " & "'" & SqlLiteral(.Item(15, I).Value) & "', " & "'" & SqlLiteral(.Item(6, I).Value) & "'" & ", " & "'" & SqlLiteral(.Item(7, I).Value) & "', " & "'" & T4 & "', " & "'" & T5 & "', " & "'" & SqlLiteral(.Item(9, I).Value) & "', " & "'X', 0, 0, " & "" & Val(.Item(8, I).Value) & ", " & "" & TmpR & ", " & "" & Math.Round(Val(.Item(8, I).Value) * TmpR, Users_Digits) & ", 0, " & "0, " & Change_To_String(True))
                        Else
                            ' Other layout: Serial and Type receive Val of columns 7 and 8, and
                            ' Qty takes column 9, the computed product in this layout.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], " & "SGroup , [NumCode], [Code], [Name], [Serial], " & "[BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], " & "[TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], " & "[SolRet], [Gather]", "" & NumRec & ", " & NumP & ", " & "'" & SqlLiteral(.Item(0, I).Value) & "', " & "'" & SqlLiteral(.Item(1, I).Value) & "', " & "" & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", " & "'" & SqlLiteral(.Item(2, I).Value) & "', " & "'" & SqlLiteral(.Item(3, I).Value) & "', " & "'" & Val(.Item(7, I).Value) & "'," & " '" & SqlLiteral(.Item(4, I).Value) & "', " & "'" & SqlLiteral(.Item(15, I).Value) & "', " & "'" & SqlLiteral(.Item(5, I).Value) & "', " & "'" & SqlLiteral(.Item(6, I).Value) & "', " & "'" & T4 & "', " & "'" & T5 & "', " & "'" & Val(.Item(8, I).Value) & "', " & "'X', 0, 0, " & "" & Val(.Item(9, I).Value) & ", " & "" & TmpR & ", " & "" & Math.Round(Val(.Item(9, I).Value) * TmpR, Users_Digits) & ", 0, " & "0, " & Change_To_String(True))
                        End If
                        If Users_Check(11) Then
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), True, TmpR, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), True, TmpR, True, SDate.Value, Pay.Text)
                        End If
                        NumP = NumP + 1
                    End If
                    ' Add_Items_Balance gets the line's allocated Tmp and TmpR; X adds TmpR as it
                    ' stands after this call, and that TmpR is also stored as the line's SolRet.
                    If Users_Check(11) Then
                        Add_Items_Balance(NoInv, SMoney.Text, SolM.Text, Tmp, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), TmpR, NumRec, SDate.Value, Pay.Text)
                        X = Math.Round(X + TmpR, Users_Digits)
                        ' The line's own Stock_G record: TypeE empty, Discount and VAT from
                        ' columns 10 and 11, UPrice, Total and TVAT from columns 12 to 14, and
                        ' Gather copied from the item.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], " & "SGroup , [NumCode], [Code], [Name], [Serial], " & "[BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], " & "[TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], " & "[SolRet], [Gather]", "" & NumRec & ", " & NumP & ", " & "'" & SqlLiteral(.Item(0, I).Value) & "', " & "'" & SqlLiteral(.Item(1, I).Value) & "', " & "" & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", " & "'" & SqlLiteral(.Item(2, I).Value) & "', " & "'" & SqlLiteral(.Item(3, I).Value) & "', " & "'" & SqlLiteral(.Item(5, I).Value) & "', " & "'" & SqlLiteral(.Item(4, I).Value) & "', " & "'" & SqlLiteral(.Item(15, I).Value) & "', " & "'" & SqlLiteral(.Item(6, I).Value) & "'" & ", " & "'" & SqlLiteral(.Item(7, I).Value) & "', " & "'" & T4 & "', " & "'" & T5 & "', " & "'" & SqlLiteral(.Item(9, I).Value) & "', '', " & "" & Val(.Item(10, I).Value) & ", " & "" & Val(.Item(11, I).Value) & "," & " " & "" & Val(.Item(8, I).Value) & ", " & "" & Val(.Item(12, I).Value) & ", " & "" & Val(.Item(13, I).Value) & ", " & "" & Val(.Item(14, I).Value) & ", " & "" & TmpR & ", " & "" & Change_To_String(CBool(DS.Tables("Stock_A").Rows(0)("Gather").ToString)))

                        ' A Stock_D price row is written only for a nonzero unit price, keyed by
                        ' invoice, SCode and item code; this branch stores the line's type, the
                        ' other branch stores the item's Type1.
                        If Val(.Item(12, I).Value) <> 0 Then
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], " & "[UPrice], [Money], " & "[SolM], [Type]", "" & NumRec & ", '" & SqlLiteral(SCode.Text) & "', " & "'" & SqlLiteral(.Item(2, I).Value) & "', " & "'" & Format(SDate.Value, S_Date) & "', " & "" & Val(.Item(12, I).Value) & ", " & "'" & SqlLiteral(SMoney.Text) & "', " & "" & Val(SolM.Text) & ", " & "'" & SqlLiteral(.Item(9, I).Value) & "'")
                        End If
                    Else
                        ' The same sequence for the other layout, with quantity values taken from
                        ' columns 7 to 9.
                        Add_Items_Balance11(NoInv, SMoney.Text, SolM.Text, Tmp, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), TmpR, NumRec, SDate.Value, Pay.Text)
                        X = Math.Round(X + TmpR, Users_Digits)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], " & "SGroup , [NumCode], [Code], [Name], [Serial], " & "[BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], " & "[TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], " & "[SolRet], [Gather]", "" & NumRec & ", " & NumP & ", " & "'" & SqlLiteral(.Item(0, I).Value) & "', " & "'" & SqlLiteral(.Item(1, I).Value) & "', " & "" & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", " & "'" & SqlLiteral(.Item(2, I).Value) & "', " & "'" & SqlLiteral(.Item(3, I).Value) & "', " & "'" & Val(.Item(7, I).Value) & "'," & " '" & SqlLiteral(.Item(4, I).Value) & "', " & "'" & SqlLiteral(.Item(15, I).Value) & "', " & "'" & SqlLiteral(.Item(5, I).Value) & "', " & "'" & SqlLiteral(.Item(6, I).Value) & "', " & "'" & T4 & "', " & "'" & T5 & "', " & "'" & Val(.Item(8, I).Value) & "', '', " & "" & Val(.Item(10, I).Value) & ", " & "" & Val(.Item(11, I).Value) & "," & " " & "" & Val(.Item(9, I).Value) & ", " & "" & Val(.Item(12, I).Value) & ", " & "" & Val(.Item(13, I).Value) & ", " & "" & Val(.Item(14, I).Value) & ", " & "" & TmpR & ", " & "" & Change_To_String(CBool(DS.Tables("Stock_A").Rows(0)("Gather").ToString)))
                        If Val(.Item(12, I).Value) <> 0 Then
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", "" & NumRec & ", '" & SqlLiteral(SCode.Text) & "', '" & SqlLiteral(.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & "" & Val(.Item(12, I).Value) & ", " & "'" & SqlLiteral(SMoney.Text) & "', " & "" & Val(SolM.Text) & ", " & "'" & SqlLiteral(DS.Tables("Stock_A").Rows(0)("Type1").ToString) & "'")
                        End If
                    End If
                    ' Stock_A rows are cleared for each line so the next line's lookup sees only
                    ' its own item; NumP then moves past the row's own Stock_G line.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' PassGo, set outside this loop, raises a warning naming the item code and
                    ' name; the save continues.
                    If PassGo Then MsgBox("كمية المادة " & .Item(2, I).Value & " - " & .Item(3, I).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With
        ' j numbers the ACC_E lines of the journal entry from 1, separately from NumP.
        j = 1
        With DG2
            For I = 0 To .RowCount - 1
                If .Item(2, I).Value <> "" Then
                    ' Column 11 receives the account's Number, or 0 when the code is not in ACC_A;
                    ' column 9 gets NumRec only when column 5 is not blank.
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlLiteral(.Item(2, I).Value) & "'", "ACC_A", DS)
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        .Item(11, I).Value = DS.Tables("ACC_A").Rows(0)("Number").ToString
                    Else
                        .Item(11, I).Value = 0
                    End If
                    If Trim(.Item(5, I).Value) = "" Then .Item(9, I).Value = 0
                    If Trim(.Item(5, I).Value) <> "" Then .Item(9, I).Value = NumRec
                    ' A line with no currency or the invoice's own currency uses the header's
                    ' SolM, SMoney and RMoney, and RMoney is written back to column 8; any other
                    ' line keeps its own columns 6 to 8. If the second currency is still empty,
                    ' ACC_Y is read by currency to find it.
                    If .Item(6, I).Value = "" Or .Item(6, I).Value = SMoney.Text Then
                        Tmp = SolM.Text : T3 = SMoney.Text : T2 = RMoney.Text
                        .Item(8, I).Value = T2
                    Else
                        Tmp = .Item(7, I).Value : T3 = .Item(6, I).Value : T2 = .Item(8, I).Value
                    End If
                    If T2 = "" Then Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SqlLiteral(T3) & "'", "ACC_Y", DS) : If DS.Tables("ACC_Y").Rows.Count > 0 Then T2 = DS.Tables("ACC_Y").Rows(0)("RMoney").ToString
                    ' Debit comes from column 0, credit from column 1 and Abeer is False. NumDoc
                    ' takes column 9, so only lines with column 5 filled are later matched by the
                    ' NumDoc = NumRec update.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], " & "[SolM], [NumCode], [Code], [Name], [Maden], " & "[Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], " & "[NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", "" & NumQ & ", " & j & ", " & "'" & SqlLiteral(T3) & "', " & "'" & SqlLiteral(T2) & "', " & "" & Tmp & ", " & "" & Val(.Item(11, I).Value) & ", " & "'" & SqlLiteral(.Item(2, I).Value) & "', " & "'" & SqlLiteral(.Item(3, I).Value) & "', " & "" & Val(.Item(0, I).Value) & ", " & "" & Val(.Item(1, I).Value) & ", " & "'" & SqlLiteral(.Item(4, I).Value) & "', " & "" & Change_To_String(False) & ", " & "'فواتير مواد', " & "" & Val(.Item(10, I).Value) & ", " & "'" & SqlLiteral(.Item(5, I).Value) & "', " & "" & Val(.Item(9, I).Value) & ", " & "0, 0, " & "'', " & "'', " & "'" & Format(SDate.Value, S_Date) & "'")
                    ' When Send is set, Make_HR gets the debit if it is nonzero, otherwise the
                    ' credit, with True or False to show which; a negative result only warns and
                    ' the save goes on.
                    If Send Then
                        If Val(.Item(0, I).Value) <> 0 Then
                            If Make_HR(Val(.Item(0, I).Value), Tmp, T3, True, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then MsgBox("تجاوز الحساب " & .Item(2, I).Value & " - " & .Item(3, I).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                        Else
                            If Make_HR(Val(.Item(1, I).Value), Tmp, T3, False, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then MsgBox("تجاوز الحساب " & .Item(2, I).Value & " - " & .Item(3, I).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                        End If
                    End If
                    ' DS is emptied after each account line so the ACC_A and ACC_Y reads start
                    ' fresh.
                    j = j + 1 : DS.Clear()
                End If
            Next
        End With
        TP1 = ""
        ' T3 now holds the posting-state text written to SSend, and its To_English form to SSendE,
        ' in both headers.
        If Send Then
            T3 = "مرحل"
        Else
            T3 = "غير مرحل"
        End If
        ' Journal header in ACC_D: Code 5, with NumInv pointing back to the Stock_F record and
        ' Audit always written False.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", " & "[Code] = 5, " & "[Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumRec] = '" & SqlLiteral(NumInv.Text) & "', " & "[NumInv] = " & NumRec & ", " & "[NoInv] = '" & SqlLiteral(NoInv) & "', " & "[NoInvE] = '" & SqlLiteral(To_English(NoInv)) & "', " & "[Maden] = " & Maden & ", " & "[Daen] = " & Daen & ", " & "[Betwen] = " & Betwen & ", " & "[Money] = '" & SqlLiteral(SMoney.Text) & "', " & "[RMoney] = '" & SqlLiteral(RMoney.Text) & "', " & "[SolM] = " & Val(SolM.Text) & ", " & "[Note] = '" & SqlLiteral(Note.Text) & "', " & "[Audit] = " & Change_To_String(False) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & SqlLiteral(T3) & "', " & "[SSendE] = '" & SqlLiteral(To_English(T3)) & "', " & "[UserName] = '" & SqlLiteral(Users_UserName) & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ)
        ' Stock header in Stock_F with the form totals, SolRet set to X and NumRec set to NumQ,
        ' pointing at the journal header; Audit comes from the form's checkbox.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", " & "[CodeInv] = 0, " & "[Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumInv] = '" & SqlLiteral(NumInv.Text) & "', " & "[NumOrder] = '" & SqlLiteral(NumOrder.Text) & "', " & "[NumRec] = " & NumQ & ", " & "[CPay] = 0, " & "[NoInv] = '" & SqlLiteral(NoInv) & "', " & "[NoInvE] = '" & SqlLiteral(To_English(NoInv)) & "', " & "[Total] = " & Val(Total.Text) & ", " & "[SolNet] = " & Val(SolNet.Text) & ", " & "[SolH] = " & Val(SolH.Text) & ", " & "[SolOther] = " & Val(SolOther.Text) & ", " & "[SolD] = " & Val(SolD.Text) & ", " & "[SolPay] = " & Val(SolPay.Text) & ", " & "[SolRet] = " & X & ", " & "[MVAT] = " & MVAT & ", " & "[Discount] = " & Val(Discount.Text) & ", " & "[Money] = '" & SqlLiteral(SMoney.Text) & "', " & "[RMoney] = '" & SqlLiteral(RMoney.Text) & "', " & "[SolM] = " & Val(SolM.Text) & ", " & "[NumCode] = " & NumCode & ", " & "[Code] = '" & SqlLiteral(SCode.Text) & "', " & "[Name] = '" & SqlLiteral(SName.Text) & "', " & "[NCustomer] = " & NCustomer & ", " & "[CCode] = '" & SqlLiteral(CCode.Text) & "', " & "[Customer] = '" & SqlLiteral(Customer.Text) & "', " & "[TSale] = '" & SqlLiteral(TSale.Text) & "', " & "[TSaleE] = '" & SqlLiteral(To_English(TSale.Text)) & "', " & "[Pay] = '" & SqlLiteral(Pay.Text) & "', " & "[TPay] = '" & SqlLiteral(TPay.Text) & "', " & "[TPayE] = '" & SqlLiteral(To_English(TPay.Text)) & "', " & "[PayTime] = " & Val(PayTime.Text) & ", " & "[Note] = '" & SqlLiteral(Note.Text) & "', " & "[SalesMan] = '" & SqlLiteral(SalesMan.Text) & "', " & "[Audit] = " & Change_To_String(Audit.Checked) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & SqlLiteral(T3) & "', " & TP1 & "[SSendE] = '" & SqlLiteral(To_English(T3)) & "', " & "[UserName] = '" & SqlLiteral(Users_UserName) & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        ' ACC_E rows whose NumDoc is this invoice take its SCode, SName and printed number.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", " & "[Code] = '" & SqlLiteral(SCode.Text) & "', " & "[Name] = '" & SqlLiteral(SName.Text) & "', " & "[SNumDoc] = '" & SqlLiteral(NumInv.Text) & "'", " Where [NumDoc] = " & NumRec)
        ' The Number of each of those ACC_E rows, in Num order, selects an ACC_D record whose
        ' Audit flag is set False.
        Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        For I = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(I)("Number").ToString)
        Next
        DS.Clear() : Majed()
        Cursor = Cursors.Default
        ' The title shows the user and NumB only when the save reached this point.
        Me.Text = "فاتورة مرتجع المبيعات / " & Users_UserName & " - " & NumB
        Exit Sub
SS_Save_Err:
        Cursor = Cursors.Default
        ' The cursor is restored, since the error may come after WaitCursor was set, and Ok =
        ' False lets the caller see that the save failed.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Convert.ToString turns Nothing and DBNull into an empty string, so grid cells that were
    ''' never filled become an empty literal; each single quote is doubled, so it's becomes it''s.
    ''' </summary>
    Private Function SqlLiteral(ByVal V As Object) As String
        Return Convert.ToString(V).Replace("'", "''")
    End Function
End Class
