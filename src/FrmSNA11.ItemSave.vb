Imports Microsoft.VisualBasic.Compatibility

Partial Public Class FrmSNA11
    Inherits Form

    ''' <summary>
    ''' Saves the open invoice in three passes. Each filled row of DG becomes Stock_G lines, and
    ''' missing Stock_A, Stock_V and Stock_W records are created along the way. Each filled row of
    ''' DG2 becomes an ACC_E line. Finally the ACC_D and Stock_F header records, keyed by NumQ and
    ''' NumRec, are rewritten.
    ''' </summary>
    Private Sub SS_Save()
        ' Any runtime error jumps to SS_Save_Err, which restores the cursor, shows Err.Description
        ' and sets Ok to False. The handler itself does not undo database writes already made
        ' before the error.
        On Error GoTo SS_Save_Err
        Me.Cursor = Cursors.WaitCursor

        ' MyCode and MyCode2 are reused. They first hold generated Stock_V/Stock_W codes, then
        ' each row's formatted Date1/Date2 strings, and at the end the send-status text and an
        ' empty SET fragment.
        Dim MyCode As String, MyCode2 As String, y As Integer, MNum As Integer, i As Integer
        ' MDD means different things in each loop. In the item loop it is the row's share of extra
        ' charges. In the account loop it is the exchange rate written to ACC_E.SolM.
        Dim MRecCurrent As String = "", MRecCurrentE As String = "", MDD As Double, MULty As Double, Y_E As Integer

        MyCode = ""
        MyCode2 = ""

        ' This runs before any new header record is created, so it works from the record numbers
        ' already held: 0 for an invoice not yet saved. Its result replaces the paid amount.
        SolPay.Text = RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))

        ' Val makes this a numeric sum, not a string concatenation. For example, SolPay "100" plus
        ' SolD "15" gives 115.
        SolPay.Text = Val(SolPay.Text) + Val(SolD.Text)

        ' For a new invoice, an empty Stock_F record is created and its number becomes NumRec.
        ' Every Stock_G and Stock_D row below uses NumRec as its key, and the final Stock_F update
        ' fills that record.
        If NumRec = 0 Then Read_NumB_Stock_F("0", NumB, "") : NumRec = Add_Rec_Empty(13, "Stock_F")
        ' Likewise, for a new invoice an empty ACC_D record is created and its number becomes
        ' NumQ. NumQ keys the ACC_E rows and the final ACC_D update.
        If NumQ = 0 Then Read_NumB_ACC_D(NoInv, ACC_D_NumB, MyCode2) : NumQ = Add_Rec_Empty(12, "ACC_D")

        ' TMulty sums MULty over all item rows, rounding at each step to Users_Digits. It is saved
        ' as Stock_F.SolRet.
        Dim TMulty As Double
        With DG
            TMulty = 0
            ' NumP is the running [Num] of Stock_G lines for this invoice. A gather item consumes
            ' two numbers, one for its extra line and one for its main line.
            NumP = 1
            For i = 0 To .RowCount - 1
                ' Rows with an empty item code in column 2, such as the grid's blank last row, are
                ' skipped completely.
                If .Item(2, i).Value <> "" Then

                    ' Apostrophes in the code are doubled so the quoted literal stays valid. When
                    ' no Stock_A row matches, the block below creates the item and its supporting
                    ' records.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i).Value), "'", "''") & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()

                        ' The name in column 0 is looked up in Stock_V. If absent, a new Stock_V
                        ' record is added with a code from Read_SCode_Stock.
                        Read_To_DataSet_P("SELECT * FROM [Stock_V] Where [Name] = @P0", "Stock_V", DS, "" & .Item(0, i).Value)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            MyCode = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & MyCode & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(0, i).Value)
                        End If

                        DS.Tables("Stock_V").Clear()

                        ' The column 1 value is found or created in Stock_W. Either way, MyCode
                        ' and T_NumRec end up holding that record's code and number.
                        Read_To_DataSet_P("SELECT * FROM [Stock_W] Where [Name] = @P0", "Stock_W", DS, "" & .Item(1, i).Value)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            MyCode = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & MyCode & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(1, i).Value)
                        Else
                            MyCode = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                        End If

                        DS.Tables("Stock_W").Clear()

                        ' The new Stock_A record is filled from the row, and the mapping depends
                        ' on Users_Check(11). When it is set: Mensure=col 6, Color=col 7,
                        ' Type1=col 9, Serial1=col 4. Otherwise: Mensure=col 5, Color=col 6,
                        ' Serial1=col 4, and Type1 is not written.
                        tNumInv = Add_Rec_Empty(1, "Stock_A")

                        If Users_Check(11) = True Then
                            Data_UpDate("Stock_A", "[Code] = @P0, " & "[NameA] = @P1, " & "[SGroup] = @P2, " & "[Mensure] = @P3, " & "[Color] = @P4, " & "[Money] = '" & SMoney.Text & "', " & "[RMoney] = '" & RMoney.Text & "', " & "[Type1] = @P5, " & "[Serial1] = @P6", " Where [Number] = " & tNumInv, .Item(2, i).Value, .Item(3, i).Value, .Item(1, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, .Item(4, i).Value)
                        Else
                            Data_UpDate("Stock_A", "[Code] = @P0, " & "[NameA] = @P1, " & "[SGroup] = @P2, " & "[Mensure] = @P3, " & "[Color] = @P4, " & "[Money] = '" & SMoney.Text & "', " & "[RMoney] = '" & RMoney.Text & "', " & "[Serial1] = @P5", " Where [Number] = " & tNumInv, .Item(2, i).Value, .Item(3, i).Value, .Item(1, i).Value, .Item(5, i).Value, .Item(6, i).Value, .Item(4, i).Value)
                        End If

                        ' Stock_A is re-read so that Rows(0) holds the new item. The rest of the
                        ' iteration reads NameA, Gather, Number and Type1 from that row.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, i).Value), "'", "''") & "'", "Stock_A", DS)
                    End If

                    ' Columns 16 and 17 are optional dates. When blank, each falls back to the
                    ' invoice date SDate. Both are formatted with S_Date for use as SQL literals.
                    If .Item(16, i).Value = "" Then
                        MyCode = Format(SDate.Value, S_Date)
                    Else
                        MyCode = Format(CDate(.Item(16, i).Value), S_Date)
                    End If

                    If .Item(17, i).Value = "" Then
                        MyCode2 = Format(SDate.Value, S_Date)
                    Else
                        MyCode2 = Format(CDate(.Item(17, i).Value), S_Date)
                    End If

                    ' (SolOther − SolH) is spread over the rows in proportion to each row's total
                    ' in column 13. Example: Total 1000, row total 250, SolOther 60, SolH 20 gives
                    ' 250×40/1000 = 10. A zero Total yields 0, which avoids dividing by zero.
                    If Val(Total.Text) <> 0 Then
                        MDD = Math.Round((Val(.Item(13, i).Value) * (Val(SolOther.Text) - Val(SolH.Text))) / Val(Total.Text), Users_Digits)
                    Else
                        MDD = 0
                    End If

                    ' Rows whose column 1 is not "*" get the stored NameA written back into column
                    ' 3. Rows marked "*" keep the name typed in the grid.
                    If .Item(1, i).Value <> "*" Then .Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString

                    ' The Gather text is converted implicitly to Boolean. Only gather items take
                    ' this branch: it calls the gather routine with False, writes an extra Stock_G
                    ' line, then calls the routine again with True.
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then
                        If Users_Check(11) = True Then
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, "", "", "", Val(.Item(8, i).Value), False, MULty, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, "", "", Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), False, MULty, True, SDate.Value, Pay.Text)
                        End If

                        ' MULty, as it stands after the gather call, is divided by the row
                        ' quantity to give a unit value. The quantity is column 8 in
                        ' Users_Check(11) mode and column 9 otherwise. Example: MULty 90 and
                        ' quantity 3 gives 30. A zero quantity gives 0.
                        If Val(.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                            MULty = Math.Round(MULty / Val(.Item(8, i).Value), Users_Digits)
                        ElseIf Val(.Item(9, i).Value) <> 0 And Users_Check(11) = False Then
                            MULty = Math.Round(MULty / Val(.Item(9, i).Value), Users_Digits)
                        Else
                            MULty = 0
                        End If

                        If Users_Check(11) = True Then
                            ' This extra gather line has TypeE 'X', zero Discount and VAT, UPrice
                            ' = MULty, Total = Qty × MULty rounded, and Gather true. Its column
                            ' mapping follows the same two layouts as the main line.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", CStr(NumRec) & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, " & "@P3, " & "@P4, " & "@P5, " & "@P6, " & "@P7" & ", @P8, '" & MyCode & "', '" & MyCode2 & "', @P9, 'X', 0, 0, " & Val(.Item(8, i).Value) & ", " & MULty & ", " & Math.Round(Val(.Item(8, i).Value) * MULty, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, i).Value, .Item(1, i).Value, .Item(2, i).Value, .Item(3, i).Value, .Item(5, i).Value, .Item(4, i).Value, .Item(15, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value)
                        Else
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", CStr(NumRec) & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, " & "@P3, '" & Val(.Item(7, i).Value) & "'," & " @P4, " & "@P5, @P6, " & "@P7, '" & MyCode & "', '" & MyCode2 & "', '" & Val(.Item(8, i).Value) & "', 'X', 0, 0, " & Val(.Item(9, i).Value) & ", " & MULty & ", " & Math.Round(Val(.Item(9, i).Value) * MULty, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, i).Value, .Item(1, i).Value, .Item(2, i).Value, .Item(3, i).Value, .Item(4, i).Value, .Item(15, i).Value, .Item(5, i).Value, .Item(6, i).Value)
                        End If

                        If Users_Check(11) = True Then
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), True, MULty, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), True, MULty, True, SDate.Value, Pay.Text)
                        End If

                        ' Advances NumP so the item's main Stock_G line gets the next [Num].
                        NumP = NumP + 1
                    End If

                    ' Users_Check(11) selects the column layout for the whole row. When set:
                    ' Serial=col 5, Mensure=col 6, Color=col 7, Qty=col 8, Type=col 9. Otherwise:
                    ' Mensure=col 5, Color=col 6, Serial=Val(col 7), Type=Val(col 8), Qty=col 9.
                    If Users_Check(11) = True Then
                        ' Receives the row's charge share MDD and the current MULty. TMulty is
                        ' accumulated only after this call returns.
                        Add_Items_Balance(NoInv, SMoney.Text, SolM.Text, MDD, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), Val(.Item(12, i).Value), Val(.Item(13, i).Value), MULty, NumRec, SDate.Value, Pay.Text)
                        TMulty = Math.Round(TMulty + MULty, Users_Digits)

                        ' The main line stores Discount col 10, VAT col 11, UPrice col 12, Total
                        ' col 13 and TVAT col 14. SolRet is MULty, and Gather copies the Stock_A
                        ' flag.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", CStr(NumRec) & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, " & "@P3, " & "@P4, " & "@P5, " & "@P6, " & "@P7" & ", @P8, '" & MyCode & "', '" & MyCode2 & "', @P9, '', " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & "," & " " & Val(.Item(8, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", " & Val(.Item(14, i).Value) & ", " & MULty & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, i).Value, .Item(1, i).Value, .Item(2, i).Value, .Item(3, i).Value, .Item(5, i).Value, .Item(4, i).Value, .Item(15, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value)

                        ' A Stock_D price record is written only when the unit price in column 12
                        ' is non-zero. CodeA is SCode.Text and CodeB is the item code. In this
                        ' mode Type comes from column 9.
                        If Val(.Item(12, i).Value) <> 0 Then
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", CStr(NumRec) & ", @P0, '" & Replace(CStr(.Item(2, i).Value), "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, i).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P1", SCode.Text, .Item(9, i).Value)
                        End If
                    Else
                        Add_Items_Balance11(NoInv, SMoney.Text, SolM.Text, MDD, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), Val(.Item(12, i).Value), Val(.Item(13, i).Value), MULty, NumRec, SDate.Value, Pay.Text)
                        TMulty = Math.Round(TMulty + MULty, Users_Digits)

                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", CStr(NumRec) & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, " & "@P3, '" & Val(.Item(7, i).Value) & "'," & " @P4, " & "@P5, @P6, " & "@P7, '" & MyCode & "', '" & MyCode2 & "', '" & Val(.Item(8, i).Value) & "', '', " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & ", " & Val(.Item(9, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", " & Val(.Item(14, i).Value) & ", " & MULty & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, i).Value, .Item(1, i).Value, .Item(2, i).Value, .Item(3, i).Value, .Item(4, i).Value, .Item(15, i).Value, .Item(5, i).Value, .Item(6, i).Value)

                        If Val(.Item(12, i).Value) <> 0 Then
                            ' In this layout the Stock_D Type is taken from the item's stored
                            ' Type1, not from the grid.
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", CStr(NumRec) & ", @P0, '" & Replace(CStr(.Item(2, i).Value), "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, i).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P1", SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString)
                        End If
                    End If

                    ' Empties the Stock_A table before the next row's item is read into it.
                    DS.Tables("Stock_A").Clear()

                    NumP = NumP + 1

                    ' PassGo is not set in this method. When it is True, a warning naming the
                    ' item's code and name is shown for this row.
                    If PassGo = True Then MsgBox("كمية المادة " & .Item(2, i).Value & " - " & .Item(3, i).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                End If
            Next i
        End With

        ' MNum numbers the ACC_E lines of this voucher, starting at 1.
        MNum = 1
        With DG2
            For y = 0 To .RowCount - 1
                If .Item(2, y).Value <> "" Then
                    ' Column 11 receives the account's record number, or 0 when the code is
                    ' unknown. It is then written as ACC_E.NumCode.
                    Read_To_DataSet_P("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, "" & .Item(2, y).Value)

                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        .Item(11, y).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Else
                        .Item(11, y).Value = 0
                    End If

                    ' Rows with a non-blank column 5 get NumRec in column 9, written as NumDoc.
                    ' This ties those lines to this invoice for the ACC_E update after the loop.
                    If Trim(.Item(5, y).Value) = "" Then .Item(9, y).Value = 0
                    If Trim(.Item(5, y).Value) <> "" Then .Item(9, y).Value = NumRec

                    ' A blank column 6, or one equal to the invoice currency, uses SolM and the
                    ' form's currency names, and also fills column 8 with RMoney. Any other
                    ' currency uses the row's own rate in column 7 and its names in columns 6 and
                    ' 8. CDbl raises an error on non-numeric text, which goes to the handler.
                    If .Item(6, y).Value = "" Or .Item(6, y).Value = SMoney.Text Then
                        MDD = CDbl(SolM.Text)
                        MRecCurrent = SMoney.Text
                        MRecCurrentE = RMoney.Text
                        .Item(8, y).Value = MRecCurrentE
                    Else
                        MDD = CDbl(.Item(7, y).Value)
                        MRecCurrent = .Item(6, y).Value
                        MRecCurrentE = .Item(8, y).Value
                    End If

                    ' If the second currency name is still empty, it is looked up in ACC_Y by the
                    ' currency name.
                    If MRecCurrentE = "" Then
                        Read_To_DataSet_P("SELECT * FROM [ACC_Y] Where [Money] = @P0", "ACC_Y", DS, MRecCurrent)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then MRecCurrentE = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                    End If

                    ' Maden and Daen come from columns 0 and 1, SNumInv from column 10 and NumDoc
                    ' from column 9. Abeer is False and Type is a fixed text.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", CStr(NumQ) & ", " & MNum & ", @P0, @P1, " & MDD & ", " & Val(.Item(11, y).Value) & ", @P2, @P3, " & Val(.Item(0, y).Value) & ", " & Val(.Item(1, y).Value) & ", @P4, " & Change_To_String(False) & ", 'فواتير مواد', " & Val(.Item(10, y).Value) & ", @P5, " & Val(.Item(9, y).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'", MRecCurrent, MRecCurrentE, .Item(2, y).Value, .Item(3, y).Value, .Item(4, y).Value, .Item(5, y).Value)
                    ' Only when Send is True, Make_HR is called with the debit amount and True if
                    ' the debit is non-zero, otherwise with the credit amount and False. A
                    ' negative result shows a warning naming the account.
                    If Send = True Then
                        If Val(.Item(0, y).Value) <> 0 Then
                            If Make_HR(Val(.Item(0, y).Value), MDD, MRecCurrent, True, .Item(2, y).Value, NumQ, SDate.Value) < 0 Then MsgBox("تجاوز الحساب " & .Item(2, y).Value & " - " & .Item(3, y).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                        Else
                            If Make_HR(Val(.Item(1, y).Value), MDD, MRecCurrent, False, .Item(2, y).Value, NumQ, SDate.Value) < 0 Then MsgBox("تجاوز الحساب " & .Item(2, y).Value & " - " & .Item(3, y).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                        End If
                    End If

                    MNum = MNum + 1
                    ' DS.Clear empties every table in DS, so the next row's ACC_A and ACC_Y
                    ' lookups start empty.
                    DS.Clear()
                End If
            Next
        End With

        MyCode2 = ""
        ' The send status is one of two fixed texts chosen by Send, and To_English of it fills
        ' SSendE. MyCode2 is cleared because it is concatenated into the Stock_F SET list, where
        ' empty adds nothing.
        If Send = True Then MyCode = "مرحل" Else MyCode = "غير مرحل"
        ' The ACC_D header gets Code 5 and NumInv = NumRec, which links it to the Stock_F record.
        ' Audit is reset to False. Maden, Daen and Betwen are used as they stand; they are not
        ' computed in this method.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Code] = 5, " & "[Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumRec] = @P0, " & "[NumInv] = " & NumRec & ", " & "[NoInv] = '" & NoInv & "', " & "[NoInvE] = '" & To_English(NoInv) & "', " & "[Maden] = " & Maden & ", " & "[Daen] = " & Daen & ", " & "[Betwen] = " & Betwen & ", " & "[Money] = '" & SMoney.Text & "', " & "[RMoney] = '" & RMoney.Text & "', " & "[SolM] = " & Val(SolM.Text) & ", " & "[Note] = @P1, " & "[Audit] = " & Change_To_String(False) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & MyCode & "', " & "[SSendE] = '" & To_English(MyCode) & "', " & "[UserName] = '" & Users_UserName & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ, NumInv.Text, Note.Text)
        ' Stock_F stores NumQ in its NumRec field, so each header points at the other. SolRet
        ' receives the total TMulty built in the item loop.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 0, " & "[Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumInv] = @P0, " & "[NumOrder] = @P1, " & "[NumRec] = " & NumQ & ", " & "[CPay] = 0, " & "[NoInv] = '" & NoInv & "', " & "[NoInvE] = '" & To_English(NoInv) & "', " & "[Total] = " & Val(Total.Text) & ", " & "[SolNet] = " & Val(SolNet.Text) & ", " & "[SolH] = " & Val(SolH.Text) & ", " & "[SolOther] = " & Val(SolOther.Text) & ", " & "[SolD] = " & Val(SolD.Text) & ", " & "[SolPay] = " & Val(SolPay.Text) & ", " & "[SolRet] = " & TMulty & ", " & "[MVAT] = " & MVAT & ", " & "[Discount] = " & Val(Discount.Text) & ", " & "[Money] = '" & SMoney.Text & "', " & "[RMoney] = '" & RMoney.Text & "', " & "[SolM] = " & Val(SolM.Text) & ", " & "[NumCode] = " & NumCode & ", " & "[Code] = @P2, " & "[Name] = @P3, " & "[NCustomer] = " & NCustomer & ", " & "[CCode] = @P4, " & "[Customer] = @P5, " & "[TSale] = '" & TSale.Text & "', " & "[TSaleE] = '" & To_English(TSale.Text) & "', " & "[Pay] = '" & Pay.Text & "', " & "[TPay] = '" & TPay.Text & "', " & "[TPayE] = '" & To_English(TPay.Text) & "', " & "[PayTime] = " & Val(PayTime.Text) & ", " & "[Note] = @P6, " & "[SalesMan] = @P7, " & "[Audit] = " & Change_To_String(Audit.Checked) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & MyCode & "', " & MyCode2 & "[SSendE] = '" & To_English(MyCode) & "', " & "[UserName] = '" & Users_UserName & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec, NumInv.Text, NumOrder.Text, SCode.Text, SName.Text, CCode.Text, Customer.Text, Note.Text, SalesMan.Text)

        ' Every ACC_E row whose NumDoc equals NumRec is refreshed with the invoice's current
        ' customer code, name and document number.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", " & "[Code] = @P0, " & "[Name] = @P1, " & "[SNumDoc] = @P2", " Where [NumDoc] = " & NumRec, SCode.Text, SName.Text, NumInv.Text)
        ' For each of those ACC_E rows, in [Num] order, Audit is reset on the ACC_D record whose
        ' Number equals that row's Number.
        Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        For Y_E = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(Y_E).Item("Number").ToString)
        Next

        DS.Clear()

        Majed()

        Me.Cursor = Cursors.Default
        ' The window title shows the user name and NumB after a successful save.
        Me.Text = "فاتورة المبيعات / " & Users_UserName & " - " & NumB
        Exit Sub
SS_Save_Err:
        Me.Cursor = Cursors.Default
        ' Ok is set to False only here, on failure. The success path leaves Ok as it was.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

End Class
