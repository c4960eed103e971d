Partial Public Class FrmSNA15
    Inherits Form

    ''' <summary>
    ''' Saves the open document in three passes. First, each filled row of DG becomes item lines in
    ''' Stock_G, with related balance and price records. Next, each filled row of DG2 becomes an
    ''' entry line in ACC_E. Last, the ACC_D and Stock_F header records are rewritten. Any runtime
    ''' error jumps to SS_Save_Err, which restores the cursor, shows Err.Description and sets Ok to
    ''' False.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Me.Cursor = Cursors.WaitCursor
        Dim T1, T4 As String
        Dim R As String = ""
        Dim SRMoney As String = ""
        T1 = "" : T4 = ""
        ' SolPay is recalculated from the current NumRec, NumQ and ACC_D_NumB before they may be
        ' assigned below. The next line then adds SolD: for example, a returned 100 with SolD 20
        ' gives SolPay 120.
        SolPay.Text = RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))
        SolPay.Text = Val(SolPay.Text) + Val(SolD.Text)
        Dim SHR, SHI, XC As Double
        Dim J, I, IC As Integer
        ' A zero NumRec or NumQ marks a document with no header yet. A NumB (or ACC_D_NumB) is
        ' read and an empty Stock_F (or ACC_D) record is added, and its Number is kept for every
        ' later insert and update. T4 is still "" when passed here.
        If NumRec = 0 Then Read_NumB_Stock_F(NoInv, NumB, "") : NumRec = Add_Rec_Empty(13, "Stock_F")
        If NumQ = 0 Then Read_NumB_ACC_D(NoInv, ACC_D_NumB, T4) : NumQ = Add_Rec_Empty(12, "ACC_D")
        XC = 0
        ' NumP is the running line number written to Stock_G [Num]. It rises by one per DG row,
        ' plus one more for each gathered item's header line.
        NumP = 1
        With DG
            For I = 0 To .RowCount - 1
                ' Rows with an empty column 2 (the item code) are skipped entirely and use no line
                ' number.
                If .Item(2, I).Value <> "" Then
                    ' If the code is not in Stock_A, the item is created on the fly. Missing
                    ' Stock_V and Stock_W names (columns 0 and 1) are added first, each with a
                    ' fresh code from Read_SCode_Stock.
                    Read_To_DataSet_P("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, "" & .Item(2, I).Value)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet_P("SELECT * FROM [Stock_V] Where [Name] = @P0", "Stock_V", DS, "" & .Item(0, I).Value)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T1 = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & T1 & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(0, I).Value)
                        End If
                        DS.Tables("Stock_V").Clear()
                        Read_To_DataSet_P("SELECT * FROM [Stock_W] Where [Name] = @P0", "Stock_W", DS, "" & .Item(1, I).Value)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            T1 = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & T1 & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(1, I).Value)
                        Else
                            T1 = DS.Tables("Stock_W").Rows(0)("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()
                        ' An empty Stock_A record is added and then filled from the row. The two
                        ' branches use different column layouts: with Users_Check(11), columns 6,
                        ' 7 and 9 feed Mensure, Color and Type1; otherwise columns 5 and 6 feed
                        ' Mensure and Color, and Type1 is not set.
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        If Users_Check(11) Then
                            Data_UpDate("Stock_A", "[Code] = @P0, " & "[NameA] = @P1, " & "[SGroup] = @P2, " & "[Mensure] = @P3, " & "[Color] = @P4, " & "[Money] = @P5, " & "[RMoney] = @P6, " & "[Type1] = @P7, " & "[Serial1] = @P8", " Where [Number] = " & tNumInv, .Item(2, I).Value, .Item(3, I).Value, .Item(1, I).Value, .Item(6, I).Value, .Item(7, I).Value, SMoney.Text, RMoney.Text, .Item(9, I).Value, .Item(4, I).Value)
                        Else
                            Data_UpDate("Stock_A", "[Code] = @P0, " & "[NameA] = @P1, " & "[SGroup] = @P2, " & "[Mensure] = @P3, " & "[Color] = @P4, " & "[Money] = @P5, " & "[RMoney] = @P6, " & "[Serial1] = @P7", " Where [Number] = " & tNumInv, .Item(2, I).Value, .Item(3, I).Value, .Item(1, I).Value, .Item(5, I).Value, .Item(6, I).Value, SMoney.Text, RMoney.Text, .Item(4, I).Value)
                        End If
                        ' Re-reading the new item is needed because the rest of the loop reads
                        ' DS.Tables("Stock_A").Rows(0), which would otherwise be empty.
                        Read_To_DataSet_P("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, "" & .Item(2, I).Value)
                    End If
                    ' Date1 and Date2 come from columns 16 and 17, falling back to SDate when
                    ' blank. Both are formatted with S_Date.
                    If .Item(16, I).Value = "" Then
                        T1 = Format(SDate.Value, S_Date)
                    Else
                        T1 = Format(CDate(.Item(16, I).Value), S_Date)
                    End If
                    If .Item(17, I).Value = "" Then
                        T4 = Format(SDate.Value, S_Date)
                    Else
                        T4 = Format(CDate(.Item(17, I).Value), S_Date)
                    End If
                    ' SHR is this row's share of (SolOther - SolH), in proportion to column 13
                    ' over Total. For example, column 13 = 50, SolOther 30, SolH 10 and Total 200
                    ' give 50 * 20 / 200 = 5. A zero Total gives 0 instead of dividing by zero.
                    If Val(Total.Text) <> 0 Then
                        SHR = Math.Round(Val(.Item(13, I).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        SHR = 0
                    End If
                    ' The displayed name in column 3 is replaced by the stored NameA, except on
                    ' rows whose column 1 is "*".
                    If .Item(1, I).Value <> "*" Then .Item(3, I).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    ' The Gather field's text is used directly as the condition. Gathered items
                    ' get an extra Stock_G header line before their normal line.
                    If DS.Tables("Stock_A").Rows(0)("Gather").ToString Then
                        If Users_Check(11) Then
                            ' First call for the gathered item, with the flag argument False. The
                            ' second call after the insert passes True, and on the Users_Check(11)
                            ' layout it also passes the row's own column values.
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, I).Value, "", "", "", Val(.Item(8, I).Value), False, SHI, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, I).Value, "", "", Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), False, SHI, True, SDate.Value, Pay.Text)
                        End If
                        ' SHI is turned into a unit price by dividing by the quantity: column 8 on
                        ' one layout, column 9 on the other. For example, SHI 120 over quantity 4
                        ' gives 30. A zero quantity sets SHI to 0.
                        If Val(.Item(8, I).Value) <> 0 And Users_Check(11) Then
                            SHI = Math.Round(SHI / Val(.Item(8, I).Value), Users_Digits)
                        ElseIf Val(.Item(9, I).Value) <> 0 And Not Users_Check(11) Then
                            SHI = Math.Round(SHI / Val(.Item(9, I).Value), Users_Digits)
                        Else
                            SHI = 0
                        End If
                        If Users_Check(11) Then
                            ' Header line for the gathered item: TypeE 'X', zero Discount and VAT,
                            ' and Total rounded as quantity times SHI. It is stored with Gather
                            ' True.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & T1 & "', '" & T4 & "', @P9, 'X', 0, 0, " & Val(.Item(8, I).Value) & ", " & SHI & ", " & Math.Round(Val(.Item(8, I).Value) * SHI, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(5, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value)
                        Else
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, I).Value) & "'," & " @P4, @P5, @P6, @P7, '" & T1 & "', '" & T4 & "', '" & Val(.Item(8, I).Value) & "', 'X', 0, 0, " & Val(.Item(9, I).Value) & ", " & SHI & ", " & Math.Round(Val(.Item(9, I).Value) * SHI, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(5, I).Value, .Item(6, I).Value)
                        End If
                        If Users_Check(11) Then
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), True, SHI, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), True, SHI, True, SDate.Value, Pay.Text)
                        End If
                        ' The gathered header consumes its own line number, so the item's normal
                        ' line below gets the next one.
                        NumP += 1
                    End If
                    ' Normal item line. Add_Items_Balance receives SHR and SHI. SHI is then added
                    ' into XC, which is later saved as SolRet on Stock_F.
                    If Users_Check(11) Then
                        Add_Items_Balance(NoInv, SMoney.Text, SolM.Text, SHR, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), SHI, NumRec, SDate.Value, Pay.Text)
                        XC = Math.Round(XC + SHI, Users_Digits)
                        ' Discount, VAT, UPrice, Total and TVAT come from columns 10 through 14,
                        ' and SolRet holds SHI. Gather copies the item's stored flag.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & T1 & "', '" & T4 & "', @P9, '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & SHI & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(5, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value)
                        ' A Stock_D price row is written only when column 12 is non-zero. It is
                        ' linked by NumRec and records SCode and the item code.
                        If Val(.Item(12, I).Value) <> 0 Then
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", @P0, @P1, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", @P2, " & Val(SolM.Text) & ", @P3", SCode.Text, .Item(2, I).Value, SMoney.Text, .Item(9, I).Value)
                        End If
                    Else
                        ' On this layout, columns 7, 8 and 9 are passed as numbers, and column 9
                        ' serves as the quantity.
                        Add_Items_Balance11(NoInv, SMoney.Text, SolM.Text, SHR, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), SHI, NumRec, SDate.Value, Pay.Text)
                        XC = Math.Round(XC + SHI, Users_Digits)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, I).Value) & "'," & " @P4, @P5, @P6, @P7, '" & T1 & "', '" & T4 & "', '" & Val(.Item(8, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & ", " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & SHI & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(5, I).Value, .Item(6, I).Value)
                        If Val(.Item(12, I).Value) <> 0 Then
                            ' Here the Stock_D Type is taken from the item's stored Type1, not
                            ' from a grid column.
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", @P0, @P1, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", @P2, " & Val(SolM.Text) & ", @P3", SCode.Text, .Item(2, I).Value, SMoney.Text, DS.Tables("Stock_A").Rows(0)("Type1").ToString)
                        End If
                    End If
                    ' The Stock_A table is cleared so that the next row's lookup does not see this
                    ' row's item.
                    DS.Tables("Stock_A").Clear()
                    NumP += 1
                    ' When PassGo is set, a warning names the item code and name. Saving still
                    ' continues.
                    If PassGo Then MsgBox("كمية المادة " & .Item(2, I).Value & " - " & .Item(3, I).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With
        ' J numbers the ACC_E lines from 1. It counts only DG2 rows with a non-empty account code.
        J = 1
        With DG2
            For I = 0 To .RowCount - 1
                If .Item(2, I).Value <> "" Then
                    ' Column 11 receives the account's Number from ACC_A, or 0 when the code is
                    ' not found.
                    Read_To_DataSet_P("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, "" & .Item(2, I).Value)
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        .Item(11, I).Value = DS.Tables("ACC_A").Rows(0)("Number").ToString
                    Else
                        .Item(11, I).Value = 0
                    End If

                    ' Column 9 links the line to this document (NumRec) only when column 5 is
                    ' non-blank; otherwise it is 0. Later, the header code and name are copied
                    ' only onto the linked lines.
                    If Trim(.Item(5, I).Value) = "" Then .Item(9, I).Value = 0
                    If Trim(.Item(5, I).Value) <> "" Then .Item(9, I).Value = NumRec

                    ' A blank currency, or one equal to the header currency, takes SolM, SMoney
                    ' and RMoney from the header and writes RMoney back into column 8. Any other
                    ' currency uses the row's columns 7, 6 and 8.
                    If .Item(6, I).Value = "" Or .Item(6, I).Value = SMoney.Text Then
                        SHR = SolM.Text
                        R = SMoney.Text
                        SRMoney = RMoney.Text
                        .Item(8, I).Value = SRMoney
                    Else
                        SHR = .Item(7, I).Value
                        R = .Item(6, I).Value
                        SRMoney = .Item(8, I).Value
                    End If
                    ' If no RMoney is known yet, it is looked up in ACC_Y by currency. It stays ""
                    ' when ACC_Y has no match.
                    If SRMoney = "" Then
                        Read_To_DataSet_P("SELECT * FROM [ACC_Y] Where [Money] = @P0", "ACC_Y", DS, R)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then SRMoney = DS.Tables("ACC_Y").Rows(0)("RMoney").ToString
                    End If
                    ' Maden and Daen come from columns 0 and 1, and NumInv comes from column 10.
                    ' The document text and the SDate date are fixed for every line.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumQ & ", " & J & ", @P0, @P1, " & SHR & ", " & Val(.Item(11, I).Value) & ", @P2, @P3, " & Val(.Item(0, I).Value) & ", " & Val(.Item(1, I).Value) & ", @P4, " & Change_To_String(False) & ", 'فواتير مواد', " & Val(.Item(10, I).Value) & ", @P5, " & Val(.Item(9, I).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'", R, SRMoney, .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(5, I).Value)
                    ' Posting only happens when Send is set. The debit amount is used if non-zero,
                    ' otherwise the credit amount with the flag False. A negative result from
                    ' Make_HR triggers a warning naming the account but does not stop the save.
                    If Send Then
                        If Val(.Item(0, I).Value) <> 0 Then
                            If Make_HR(Val(.Item(0, I).Value), SHR, R, True, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(2, I).Value & " - " & .Item(3, I).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        Else
                            If Make_HR(Val(.Item(1, I).Value), SHR, R, False, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(2, I).Value & " - " & .Item(3, I).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        End If
                    End If
                    J += 1
                    ' DS.Clear empties every table in DS, not just ACC_A and ACC_Y.
                    DS.Clear()
                End If
            Next
        End With

        R = ""
        ' T4 is reused as the posting-status text. Its English form is produced with To_English
        ' for the SSendE columns.
        If Send Then
            T4 = "مرحل"
        Else
            T4 = "غير مرحل"
        End If
        ' The ACC_D header is rewritten with Code 7 and NumInv set to NumRec. Audit is always
        ' reset to False here.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Code] = 7, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = @P0, [NumInv] = " & NumRec & ", [NoInv] = '" & NoInv & "', [NoInvE] = '" & To_English(NoInv) & "', [Maden] = " & Maden & ", [Daen] = " & Daen & ", [Betwen] = " & Betwen & ", [Money] = @P1, [RMoney] = @P2, " & "[SolM] = " & Val(SolM.Text) & ", " & "[Note] = @P3, " & "[Audit] = " & Change_To_String(False) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & T4 & "', " & "[SSendE] = '" & To_English(T4) & "', " & "[UserName] = '" & Users_UserName & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ, NumInv.Text, SMoney.Text, RMoney.Text, Note.Text)
        ' The Stock_F header is rewritten with CodeInv 2. Its NumRec holds NumQ, which cross-links
        ' the two headers. SolRet holds XC, the sum of SHI over all item lines.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = @P0, [NumOrder] = @P1, [NumRec] = " & NumQ & ", [CPay] = 0, [NoInv] = '" & NoInv & "', [NoInvE] = '" & To_English(NoInv) & "', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolOther] = " & Val(SolOther.Text) & ", [SolD] = " & Val(SolD.Text) & ", [SolPay] = " & Val(SolPay.Text) & ", [SolRet] = " & XC & ", [MVAT] = " & MVAT & ", [Discount] = " & Val(Discount.Text) & ", " & "[Money] = @P2, " & "[RMoney] = @P3, " & "[SolM] = " & Val(SolM.Text) & ", " & "[NumCode] = " & NumCode & ", " & "[Code] = @P4, " & "[Name] = @P5, " & "[NCustomer] = " & NCustomer & ", [CCode] = @P6, [Customer] = @P7, " & "[TSale] = @P8, " & "[TSaleE] = @P9, " & "[Pay] = @P10, " & "[TPay] = @P11, " & "[TPayE] = @P12, " & "[PayTime] = " & Val(PayTime.Text) & ", " & "[Note] = @P13, " & "[SalesMan] = @P14, " & "[Audit] = " & Change_To_String(Audit.Checked) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & T4 & "', " & R & "[SSendE] = '" & To_English(T4) & "', " & "[UserName] = '" & Users_UserName & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec, NumInv.Text, NumOrder.Text, SMoney.Text, RMoney.Text, SCode.Text, SName.Text, CCode.Text, Customer.Text, TSale.Text, To_English(TSale.Text), Pay.Text, TPay.Text, To_English(TPay.Text), Note.Text, SalesMan.Text)
        ' Every ACC_E line whose NumDoc equals NumRec receives the header's code, name and
        ' document number. These are the DG2 lines that had column 5 filled.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", " & "[Code] = @P0, " & "[Name] = @P1, " & "[SNumDoc] = @P2", " Where [NumDoc] = " & NumRec, SCode.Text, SName.Text, NumInv.Text)
        ' For each of those lines, in [Num] order, the ACC_D record whose Number matches the
        ' line's Number has its Audit set to False.
        Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        For IC = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(IC)("Number").ToString)
        Next
        DS.Clear()
        Majed()
        Me.Cursor = Cursors.Default
        ' The window title shows the user name and the NumB assigned to this document.
        Me.Text = "مذكرة مرتجع إخراج مواد / " & Users_UserName & " - " & NumB
        Exit Sub
' Error exit. Everything from the first failing statement onward is skipped, and Ok = False lets
' the caller detect the failure.
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
End Class
