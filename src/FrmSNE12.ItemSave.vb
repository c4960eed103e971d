Partial Public Class FrmSNE12
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the whole returned-sales invoice. The Stock_F header, the ACC_D journal header,
    ''' Stock_G item lines, Stock_D price rows and ACC_E journal lines are written in that
    ''' dependency order. Any runtime error jumps to SS_Save_Err, which restores the cursor, shows
    ''' the error text and sets Ok to False, leaving already-written rows in place.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Me.Cursor = Cursors.WaitCursor
        Dim SR As String = ""
        Dim DateStock As String = ""
        Dim tR As String = ""
        Dim MSale As String = ""
        Dim tCostM As Double
        Dim SExDA As Double
        Dim I As Integer
        Dim NowI As Integer
        Dim ASolPay As Double
        ' The value returned by Module7.RemoveItemsAndAccountsBalance becomes SolPay. It is called
        ' with the current record numbers NumRec, NumQ and ACC_D_NumB and the current SolPay
        ' amount.
        SolPay.Text = Module7.RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))
        ' Val makes this numeric addition, not text concatenation. If the helper returned 100 and
        ' SolD is 15, SolPay becomes 115 rather than "10015".
        SolPay.Text = Val(SolPay.Text) + Val(SolD.Text)
        '''''' --------- Save Stock_F
        If NumRec = 0 Then
            ' A zero NumRec means the invoice has no Stock_F row yet. NumB is filled first, then
            ' an empty row is added, and its number becomes NumRec. The final Data_UpDate on
            ' Stock_F fills in that row's fields.
            Call Read_NumB_Stock_F("0", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        If NumQ = 0 Then
            ' This does the same for the journal side. ACC_D_NumB is read for NoInv and an empty
            ' ACC_D row is allocated as NumQ. DateStock is reassigned for every item row before it
            ' is used below.
            Call Read_NumB_ACC_D(NoInv, ACC_D_NumB, DateStock)
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If
        ' ASolPay collects each item row's SExDA and is stored as Stock_F.SolRet. NumP is the
        ' running Num of Stock_G lines for this invoice and restarts at 1 on every save.
        ASolPay = 0
        NumP = 1
        With DG
            For I = 0 To .RowCount - 1
                ' Rows with an empty code in column 2 are skipped. Nothing also compares equal to
                ' "" in VB, so untouched cells are skipped too.
                If Not .Item(2, I).Value = "" Then
                    ' Single quotes in the code are doubled, so codes containing an apostrophe
                    ' still match.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, I).Value), "'", "''") & "'", "Stock_A", DS)

                    ' An unknown code means the product is created on the fly. The group named in
                    ' column 0 is created in Stock_V and the name in column 1 in Stock_W, each
                    ' only if missing. Then a new Stock_A row is made and the product is read
                    ' again.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        ''''' ------ SGoup
                        Call Read_To_DataSet_P("SELECT * FROM [Stock_V] Where [Name] = @P0", "Stock_V", DS, "" & .Item(0, I).Value)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            ' A new Stock_V row gets its code from Read_SCode_Stock. Its name is
                            ' set through parameter @P0, so any text in the grid cell is accepted
                            ' as is.
                            SR = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & SR & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(0, I).Value)
                        End If
                        DS.Tables("Stock_V").Clear()
                        ''''' ------ No Gather
                        Call Read_To_DataSet_P("SELECT * FROM [Stock_W] Where [Name] = @P0", "Stock_W", DS, "" & .Item(1, I).Value)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            SR = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & SR & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(1, I).Value)
                        Else
                            ' When the Stock_W name already exists, its stored Code and Number are
                            ' taken instead of creating a duplicate row.
                            SR = DS.Tables("Stock_W").Rows(0)("Code").ToString()
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString()
                        End If
                        DS.Tables("Stock_W").Clear()
                        ''''' ------ Stock_A
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        If Users_Check(11) Then
                            Data_UpDate("Stock_A", "[Code] = @P0" _
                                        & ", " & "[NameA] = @P1" _
                                        & ", " & "[SGroup] = @P2" _
                                        & ", " & "[Mensure] = @P3" _
                                        & ", " & "[Color] = @P4" _
                                        & ", " & "[Money] = '" & SMoney.Text _
                                        & "', " & "[RMoney] = '" & RMoney.Text _
                                        & "', " & "[Type1] = @P5" _
                                        & ", " & "[Serial1] = @P6", " Where [Number] = " & tNumInv, .Item(2, I).Value, .Item(3, I).Value, .Item(1, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, .Item(4, I).Value)
                        Else
                            Data_UpDate("Stock_A", "[Code] = @P0" _
                                        & ", " & "[NameA] = @P1" _
                                        & ", " & "[SGroup] = @P2" _
                                        & ", " & "[Mensure] = @P3" _
                                        & ", " & "[Color] = @P4" _
                                        & ", " & "[Money] = '" & SMoney.Text _
                                        & "', " & "[RMoney] = '" & RMoney.Text _
                                        & "', " & "[Serial1] = @P5", " Where [Number] = " & tNumInv, .Item(2, I).Value, .Item(3, I).Value, .Item(1, I).Value, .Item(5, I).Value, .Item(6, I).Value, .Item(4, I).Value)
                        End If
                        ' The product is read again so Rows(0) exists for a product created just
                        ' above. Every later reference to Stock_A Rows(0) relies on this.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, I).Value), "'", "''") & "'", "Stock_A", DS)
                    End If
                    ''''''' -------- Stock_G
                    If .Item(16, I).Value = "" Then : SR = Format(SDate.Value, S_Date) : Else : SR = Format(CDate(.Item(16, I).Value), S_Date) : End If
                    If .Item(17, I).Value = "" Then : DateStock = Format(SDate.Value, S_Date) : Else : DateStock = Format(CDate(.Item(17, I).Value), S_Date) : End If
                    ' tCostM is the row's share of SolOther minus SolH, in proportion to the row
                    ' total in column 13. Example: column 13 = 200, SolOther = 50, SolH = 10,
                    ' Total = 1000 gives 200 × 40 / 1000 = 8, rounded to Users_Digits. A zero
                    ' Total yields 0 instead of a division by zero.
                    If Not Val(Total.Text) = 0 Then
                        tCostM = Math.Round((Val(.Item(13, I).Value) * (Val(SolOther.Text) - Val(SolH.Text))) / Val(Total.Text), Users_Digits)
                    Else
                        tCostM = 0
                    End If
                    ' Except on rows whose column 1 is "*", the displayed name is replaced by the
                    ' stored NameA. The Stock_G inserts below then use that name.
                    If Not .Item(1, I).Value = "*" Then
                        .Item(3, I).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString()
                    End If

                    ' The Gather text is implicitly converted to Boolean. A value that cannot be
                    ' converted raises an error and ends in SS_Save_Err. A gather product gets an
                    ' extra summary Stock_G line, marked TypeE 'X', before its normal line.
                    If DS.Tables("Stock_A").Rows(0)("Gather").ToString() Then
                        If Users_Check(11) Then
                            ' The first call passes False and SExDA. The value SExDA holds
                            ' afterwards is treated below as the total for the row's quantity.
                            Call Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString(), .Item(0, I).Value, "", "", "", Val(.Item(8, I).Value), False, SExDA, True, SDate.Value, Pay.Text)
                        Else
                            Call Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString(), .Item(0, I).Value, "", "", Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), False, SExDA, True, SDate.Value, Pay.Text)
                        End If
                        ' The total is turned into a unit value by dividing by the quantity.
                        ' Quantity is column 8 in layout 11, otherwise column 9. Example: SExDA 90
                        ' and quantity 3 give 30. A zero quantity sets SExDA to 0 instead of
                        ' dividing.
                        If Not Val(.Item(8, I).Value) = 0 And Users_Check(11) Then
                            SExDA = Math.Round(SExDA / Val(.Item(8, I).Value), Users_Digits)
                        ElseIf Not Val(.Item(9, I).Value) = 0 And Users_Check(11) = False Then
                            SExDA = Math.Round(SExDA / Val(.Item(9, I).Value), Users_Digits)
                        Else : SExDA = 0
                        End If
                        ' The summary line stores Qty, UPrice = SExDA and Total = Qty × SExDA
                        ' rounded, with Discount, VAT, TVAT and SolRet all 0 and Gather True. In
                        ' the other layout, Serial receives Val of column 7 and Type receives Val
                        ' of column 8 as text.
                        If Users_Check(11) Then
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0)("Number").ToString() & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & SR & "', '" & DateStock & "', @P9, 'X', 0, 0, " & Val(.Item(8, I).Value) & ", " & SExDA & ", " & Math.Round(Val(.Item(8, I).Value) * SExDA, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(5, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value)
                        Else
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0)("Number").ToString() & ", @P2, @P3, '" & Val(.Item(7, I).Value) & "'," & " @P4, @P5, @P6, @P7, '" & SR & "', '" & DateStock & "', '" & Val(.Item(8, I).Value) & "', 'X', 0, 0, " & Val(.Item(9, I).Value) & ", " & SExDA & ", " & Math.Round(Val(.Item(9, I).Value) * SExDA, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(5, I).Value, .Item(6, I).Value)
                        End If
                        If Users_Check(11) Then
                            ' The second call repeats the gather handling with the True flag, now
                            ' also passing the row's extra columns. SExDA at this point holds the
                            ' per-unit value.
                            Call Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString(), .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), True, SExDA, True, SDate.Value, Pay.Text)
                        Else
                            Call Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0)("Number").ToString(), .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), True, SExDA, True, SDate.Value, Pay.Text)
                        End If
                        ' The summary line consumes a Num of its own, so the normal line written
                        ' next gets the following number. A gather row therefore uses two Num
                        ' values.
                        NumP = NumP + 1
                    End If
                    ''''''' -------- Stock_B / Stock_C / Stock_G / Stock_D
                    If Users_Check(11) Then
                        Call Add_Items_Balance(NoInv, SMoney.Text, SolM.Text, tCostM, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), SExDA, NumRec, SDate.Value, Pay.Text)
                        ' The SExDA value left after the balance call is added to ASolPay with
                        ' rounding at every step. For example, 12.34 + 7.5 gives 19.84.
                        ASolPay = Math.Round(ASolPay + SExDA, Users_Digits)
                        ' Discount, VAT, UPrice, Total and TVAT come from columns 10 to 14, and
                        ' Qty from column 8. SolRet gets SExDA. Gather copies the product's own
                        ' flag, so a gather product's normal line is flagged too.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0)("Number").ToString() & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & SR & "', '" & DateStock & "', @P9, '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & SExDA & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString()), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(5, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value)
                        ' A Stock_D row is written only when the unit price in column 12 is
                        ' non-zero. It links the invoice code SCode to the item code, with Type
                        ' taken from column 9.
                        If Not Val(.Item(12, I).Value) = 0 Then Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", @P0, @P1, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P2", SCode.Text, .Item(2, I).Value, .Item(9, I).Value)
                    Else
                        Call Add_Items_Balance11(NoInv, SMoney.Text, SolM.Text, tCostM, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), SExDA, NumRec, SDate.Value, Pay.Text)
                        ASolPay = Math.Round(ASolPay + SExDA, Users_Digits)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0)("Number").ToString() & ", @P2, @P3, '" & Val(.Item(7, I).Value) & "'," & " @P4, @P5, @P6, @P7, '" & SR & "', '" & DateStock & "', '" & Val(.Item(8, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & SExDA & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString()), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(5, I).Value, .Item(6, I).Value)
                        ' This layout has no Type column in the grid, so the Stock_D Type comes
                        ' from the product's stored Type1 instead.
                        If Not Val(.Item(12, I).Value) = 0 Then Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & "," & " @P0, @P1, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P2", SCode.Text, .Item(2, I).Value, DS.Tables("Stock_A").Rows(0)("Type1").ToString())
                    End If
                    ' Clearing here keeps this product's row from remaining in the table when the
                    ' next row's code is read, so Rows(0) refers to the current product.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' PassGo is not set in this method. When it is True, the warning is shown for
                    ' every saved row, and saving continues either way.
                    If PassGo = True Then MsgBox("The product qty " & .Item(2, I).Value & " - " & .Item(3, I).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With
        ''' Save Acounts ED
        j = 1
        ' Each DG2 row with an account code in column 2 becomes one ACC_E line under journal NumQ,
        ' numbered by j from 1.
        With DG2
            For I = 0 To .RowCount - 1
                If Not .Item(2, I).Value = "" Then
                    ' Column 11 receives the account's ACC_A Number, or 0 when the code is
                    ' unknown. It is then stored as NumCode.
                    Call Read_To_DataSet_P("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, "" & .Item(2, I).Value)

                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        .Item(11, I).Value = DS.Tables("ACC_A").Rows(0)("Number").ToString()
                    Else
                        .Item(11, I).Value = 0
                    End If
                    ' Column 5 is the document reference. When it is filled, column 9 becomes
                    ' NumRec and is stored as NumDoc, tying the line to this invoice. When it is
                    ' blank, NumDoc is 0 and the final re-stamp of ACC_E leaves the line alone.
                    If Trim(.Item(5, I).Value) = "" Then
                        .Item(9, I).Value = 0
                    End If
                    If Not Trim(.Item(5, I).Value) = "" Then
                        .Item(9, I).Value = NumRec
                    End If
                    ' A blank row currency, or one equal to the invoice currency, uses the
                    ' invoice's SolM rate, SMoney and RMoney, and writes RMoney back into column
                    ' 8. Otherwise the row's own currency, rate and RMoney from columns 6, 7 and 8
                    ' are used. tCostM is reused here as the rate.
                    If .Item(6, I).Value = "" Or .Item(6, I).Value = SMoney.Text Then
                        tCostM = SolM.Text : MSale = SMoney.Text : tR = RMoney.Text : .Item(8, I).Value = tR
                    Else
                        tCostM = .Item(7, I).Value : MSale = .Item(6, I).Value : tR = .Item(8, I).Value
                    End If
                    ' An empty RMoney is looked up in ACC_Y by currency name. If nothing is found,
                    ' it stays empty and is stored that way.
                    If tR = "" Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & MSale & "'", "ACC_Y", DS)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then tR = DS.Tables("ACC_Y").Rows(0)("RMoney").ToString()
                    End If
                    ' Maden and Daen come from columns 0 and 1 and the note from column 4. SNumInv
                    ' is 'Invoices', NumInv comes from column 10, and SNumDoc from column 5.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumQ & ", " & j & ", '" & MSale & "', '" & tR & "', " & tCostM & ", " & Val(.Item(11, I).Value) & ", @P0, @P1, " & Val(.Item(0, I).Value) & ", " & Val(.Item(1, I).Value) & ", @P2, " & Change_To_String(False) & ", 'Invoices', " & Val(.Item(10, I).Value) & ", @P3, " & Val(.Item(9, I).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'", .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(5, I).Value)
                    ' Make_HR is called only for a sent invoice. A non-zero debit in column 0 is
                    ' passed with True; otherwise the credit in column 1 is passed with False. A
                    ' negative result only shows a warning and does not stop the save.
                    If Send Then
                        If Not Val(.Item(0, I).Value) = 0 Then
                            If Make_HR(Val(.Item(0, I).Value), tCostM, MSale, True, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then MsgBox("The account " & .Item(2, I).Value & " - " & .Item(3, I).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                        Else
                            If Make_HR(Val(.Item(1, I).Value), tCostM, MSale, False, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then MsgBox("The account " & .Item(2, I).Value & " - " & .Item(3, I).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                        End If
                    End If
                    j = j + 1
                    ' DS.Clear empties every table of the dataset, so each account row starts from
                    ' a fresh ACC_A and ACC_Y read.
                    DS.Clear()
                End If
            Next
        End With
        ' MSale is concatenated into the Stock_F SET list right after SSend. Emptying it here
        ' keeps that list well formed.
        MSale = ""
        ' tR becomes one of two status labels chosen by Send. It is stored as is in SSend and
        ' through To_English in SSendE, in both headers.
        If Send Then : tR = "مرحل" : Else : tR = "غير مرحل" : End If
        ' The journal header is written last. Code is 5, NumInv holds NumRec to link back to
        ' Stock_F, and the NumRec field receives the invoice number text as a parameter. NoInv is
        ' kept raw in NoInvE and converted by To_Arabic in NoInv. Audit is reset to False.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", " _
                    & "[Code] = 5" & ", " _
                    & "[Date] = '" & Format(SDate.Value, S_Date) & "', " _
                    & "[NumRec] = @P0, " _
                    & "[NumInv] = " & NumRec & ", " _
                    & "[NoInvE] = '" & NoInv & "', " _
                    & "[NoInv] = '" & To_Arabic(NoInv) & "', " _
                    & "[Maden] = " & Maden & ", " _
                    & "[Daen] = " & Daen & ", " _
                    & "[Betwen] = " & Betwen & ", " _
                    & "[Money] = '" & SMoney.Text & "', " _
                    & "[RMoney] = '" & RMoney.Text & "', " _
                    & "[SolM] = " & Val(SolM.Text) & ", " _
                    & "[Note] = '" & Note.Text.Replace("'", "''") & "', " _
                    & "[Audit] = " & Change_To_String(False) & ", " _
                    & "[SP] = " & Change_To_String(SP.Checked) & ", " _
                    & "[Send] = " & Change_To_String(Send) & ", " _
                    & "[SSend] = '" & tR & "', " _
                    & "[SSendE] = '" & To_English(tR) & "', " _
                    & "[UserName] = '" & Users_UserName & "', " _
                    & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ, NumInv.Text)
        ' The Stock_F header links back to the journal through NumRec = NumQ. It stores the
        ' recomputed SolPay and ASolPay as SolRet. The codes, names and free-text numbers are
        ' bound as @P0 to @P5 in the order passed at the end.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", " _
                    & "[CodeInv] = 0, " _
                    & "[Date] = '" & Format(SDate.Value, S_Date) & "', " _
                    & "[NumInv] = @P0, " _
                    & "[NumOrder] = @P1, " _
                    & "[NumRec] = " & NumQ & ", " _
                    & "[CPay] = 0, " _
                    & "[NoInvE] = '" & NoInv & "', " _
                    & "[NoInv] = '" & To_Arabic(NoInv) & "', " _
                    & "[Total] = " & Val(Total.Text) & ", " _
                    & "[SolNet] = " & Val(SolNet.Text) & ", " _
                    & "[SolH] = " & Val(SolH.Text) & ", " _
                    & "[SolOther] = " & Val(SolOther.Text) & ", " _
                    & "[SolD] = " & Val(SolD.Text) & ", " _
                    & "[SolPay] = " & Val(SolPay.Text) & ", " _
                    & "[SolRet] = " & ASolPay & ", " _
                    & "[MVAT] = " & MVAT & ", " _
                    & "[Discount] = " & Val(Discount.Text) & ", " _
                    & "[Money] = '" & SMoney.Text & "', " _
                    & "[RMoney] = '" & RMoney.Text & "', " _
                    & "[SolM] = " & Val(SolM.Text) & ", " _
                    & "[NumCode] = " & NumCode & ", " _
                    & "[Code] = @P2, " _
                    & "[Name] = @P3, " _
                    & "[NCustomer] = " & NCustomer & ", " _
                    & "[CCode] = @P4, " _
                    & "[Customer] = '" & Customer.Text.Replace("'", "''") & "', " _
                    & "[TSaleE] = '" & TSale.Text & "', " _
                    & "[TSale] = '" & To_Arabic(TSale.Text) & "', " _
                    & "[Pay] = '" & Pay.Text & "', " _
                    & "[TPayE] = '" & TPay.Text & "', " _
                    & "[TPay] = '" & To_Arabic(TPay.Text) & "', " _
                    & "[PayTime] = " & Val(PayTime.Text) & ", " _
                    & "[Note] = '" & Note.Text.Replace("'", "''") & "', " _
                    & "[SalesMan] = @P5, " _
                    & "[Audit] = " & Change_To_String(Audit.Checked) & ", " _
                    & "[SP] = " & Change_To_String(SP.Checked) & ", " _
                    & "[Send] = " & Change_To_String(Send) & ", " _
                    & "[SSend] = '" & tR & "', " & MSale & "" _
                    & "[SSendE] = '" & To_English(tR) & "', " _
                    & "[UserName] = '" & Users_UserName & "', " _
                    & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec, NumInv.Text, NumOrder.Text, SCode.Text, SName.Text, CCode.Text, SalesMan.Text)
        ' Every ACC_E line whose NumDoc is this invoice is re-stamped with the invoice's supplier
        ' NumCode, Code, Name and document number. This includes lines saved earlier under the
        ' same NumRec.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode _
                    & ", " & "[Code] = @P0" _
                    & ", " & "[Name] = @P1" _
                    & ", " & "[SNumDoc] = @P2", " Where [NumDoc] = " & NumRec, SCode.Text, SName.Text, NumInv.Text)
        ' The matching ACC_E Numbers are read in Num order. For each one, the ACC_D row with that
        ' same Number gets Audit set to False.
        Call Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        For NowI = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(NowI)("Number").ToString())
        Next
        DS.Clear()
        ' Majed runs only after every table write has succeeded, before the cursor is restored.
        Majed()
        Me.Cursor = Cursors.Default
        ' The caption shows the current user and the stock number NumB assigned to this invoice.
        Me.Text = "Returned Sales Invoice / " & Users_UserName & " - " & NumB
        ' Exit Sub keeps the success path from falling into the error handler below.
        Exit Sub
SS_Save_Err:
        Me.Cursor = Cursors.Default
        ' Ok = False is the only failure signal this method gives the caller besides the message
        ' box. Ok is not set on success here.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
End Class
