Imports ADODB
Partial Public Class FrmSNE13
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the whole document from the form. It recomputes SolPay, creates the Stock_F and ACC_D
    ''' header records when NumRec or NumQ is 0, and writes one or two Stock_G lines per DG row,
    ''' first creating any missing Stock_A, Stock_V and Stock_W records. It then writes one ACC_E
    ''' line per DG2 row, updates both headers and clears Audit on linked ACC_D records. NumRec is
    ''' the Stock_F Number and NumQ the ACC_D Number, and each header stores the other's number.
    ''' </summary>
    Private Sub SS_Save()

        ' Any step below that fails, including a CDate conversion or a database call, jumps to
        ' SS_Save_Err, and nothing after the failing line runs.
        On Error GoTo SS_Save_Err

        Me.Cursor = Cursors.WaitCursor

        Dim bDaen As Double
        ' In VB.NET every name in this Dim is an Integer; KH numbers the ACC_E lines actually
        ' written, starting at 1.
        Dim I, K, KK, KH As Integer

        ' Both are reused. DDate first holds a newly issued Stock_V or Stock_W code, then the
        ' row's Date1; DDate1 holds the row's Date2 and is still "" when passed to
        ' Read_NumB_ACC_D.
        Dim DDate, DDate1 As String
        Dim T_NumInv As Double

        ' Type1 and Type2 carry each DG2 line's currency pair, and later the posting status text
        ' written to both headers.
        Dim Type1, Type2 As String

        Type1 = ""
        Type2 = ""

        DDate = ""
        DDate1 = ""

        ' The helper gets the current NumRec, NumQ, ACC_D_NumB and the numeric SolPay, and its
        ' result replaces SolPay. This runs before the zero checks below, so for a new document it
        ' sees 0 for NumRec and NumQ.
        SolPay.Text = RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))

        ' SolD is added to that result: a result of 100 and a SolD of 15 leave SolPay at 115, the
        ' value later saved as Stock_F.SolPay.
        SolPay.Text = Val(SolPay.Text) + Val(SolD.Text)

        'Climbing

        If NumRec = 0 Then

            ' A new document gets its NumB from Read_NumB_Stock_F, then an empty Stock_F record
            ' whose returned Number becomes NumRec, the key of every Stock_G line and of the final
            ' Stock_F update.
            Read_NumB_Stock_F(NoInv, NumB, "")

            NumRec = Add_Rec_Empty(13, "Stock_F")


        End If

        'ACC_D

        If NumQ = 0 Then

            Read_NumB_ACC_D(NoInv, ACC_D_NumB, DDate1)

            ' Same for the voucher: NumQ becomes the new ACC_D record's Number, which keys every
            ' ACC_E line inserted below and the ACC_D update at the end.
            NumQ = Add_Rec_Empty(12, "ACC_D")

        End If

        ' SolRet is per row; TSolRet sums it, rounding to Users_Digits after each addition, and is
        ' stored as Stock_F.SolRet.
        Dim SolRet, TSolRet As Double
        TSolRet = 0.0

        ' NumP is the Num of the next Stock_G line; it restarts at 1 on each save and advances
        ' once per line written, so a gathered item uses two numbers.
        NumP = 1

        'Items


        For I = 0 To DG.RowCount - 1 Step 1

            ' Rows whose column 2, the code matched against Stock_A.Code, is empty write nothing
            ' at all.
            If DG.Item(2, I).Value <> "" Then

                'Stock_A

                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(DG.Item(2, I).Value) & "'", "Stock_A", DS)

                ' When no Stock_A record has this code, the item is created here. First the
                ' Stock_V entry named by column 0 and the Stock_W entry named by column 1 are made
                ' to exist.
                If DS.Tables("Stock_A").Rows.Count = 0 Then

                    ' Emptied because Stock_A is read again at the end of this block, and Rows(0)
                    ' must then be the record just created.
                    DS.Tables("Stock_A").Clear()
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText(DG.Item(0, I).Value) & "'", "Stock_V", DS)

                    If DS.Tables("Stock_V").Rows.Count = 0 Then

                        ' Read_SCode_Stock supplies the new code, and Add_Rec_Empty(17, ...) adds
                        ' an empty record whose Number the update fills with that code and the
                        ' column 0 name.
                        DDate = Read_SCode_Stock("Stock_V")

                        T_NumRec = Add_Rec_Empty(17, "Stock_V")

                        'Stock_V

                        Data_UpDate("Stock_V", "[Code] = '" & SqlText(DDate) _
                                    & "', [Name] = '" & SqlText(DG.Item(0, I).Value) & "'", " Where [Number] = " & T_NumRec)

                    End If
                    DS.Tables("Stock_V").Clear()
                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText(DG.Item(1, I).Value) & "'", "Stock_W", DS)

                    ' Same create-if-missing step for Stock_W by the column 1 name; when a match
                    ' exists, its Code and Number are only read into the scratch variables.
                    If DS.Tables("Stock_W").Rows.Count = 0 Then

                        DDate = Read_SCode_Stock("Stock_W")

                        T_NumRec = Add_Rec_Empty(17, "Stock_W")

                        'Stock_W

                        Data_UpDate("Stock_W", "[Code] = '" & SqlText(DDate) _
                                    & "', [Name] = '" & SqlText(DG.Item(1, I).Value) & "'", " Where [Number] = " & T_NumRec)

                    Else
                        DDate = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                        T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                    End If
                    DS.Tables("Stock_W").Clear()

                    ' VB names are case-insensitive, so tNumInv is the same variable as T_NumInv;
                    ' it holds the new Stock_A Number until the cost share below overwrites it.
                    tNumInv = Add_Rec_Empty(1, "Stock_A")

                    ' Users_Check(11) picks between the two DG column layouts used throughout this
                    ' loop. When true, Mensure and Color are columns 6 and 7 and Type1 comes from
                    ' column 9; otherwise they are columns 5 and 6 and Type1 is not set. Money and
                    ' RMoney always come from the header.
                    If Users_Check(11) Then

                        Data_UpDate("Stock_A", "[Code] = '" & SqlText(DG.Item(2, I).Value) _
                                    & "', " & "[NameA] = '" & SqlText(DG.Item(3, I).Value) _
                                    & "', " & "[SGroup] = '" & SqlText(DG.Item(1, I).Value) _
                                    & "', " & "[Mensure] = '" & SqlText(DG.Item(6, I).Value) _
                                    & "', " & "[Color] = '" & SqlText(DG.Item(7, I).Value) _
                                    & "', " & "[Money] = '" & SqlText(SMoney.Text) _
                                    & "', " & "[RMoney] = '" & SqlText(RMoney.Text) _
                                    & "', " & "[Type1] = '" & SqlText(DG.Item(9, I).Value) _
                                    & "', " & "[Serial1] = '" & SqlText(DG.Item(4, I).Value) _
                                     & "'", " Where [Number] = " & tNumInv)

                    Else


                        Data_UpDate("Stock_A", "[Code] = '" & SqlText(DG.Item(2, I).Value) _
                                    & "', " & "[NameA] = '" & SqlText(DG.Item(3, I).Value) _
                                    & "', " & "[SGroup] = '" & SqlText(DG.Item(1, I).Value) _
                                    & "', " & "[Mensure] = '" & SqlText(DG.Item(5, I).Value) _
                                    & "', " & "[Color] = '" & SqlText(DG.Item(6, I).Value) _
                                    & "', " & "[Money] = '" & SqlText(SMoney.Text) _
                                    & "', " & "[RMoney] = '" & SqlText(RMoney.Text) _
                                    & "', " & "[Serial1] = '" & SqlText(DG.Item(4, I).Value) _
                                     & "'", " Where [Number] = " & tNumInv)


                    End If


                    ' Re-read so the rest of the row uses the new record's NameA, Gather flag and
                    ' Number.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(DG.Item(2, I).Value) & "'", "Stock_A", DS)

                End If

                'Date1,Date2

                If DG.Item(16, I).Value = "" Then

                    ' Columns 16 and 17 give Date1 and Date2. A blank cell falls back to SDate; a
                    ' filled one goes through CDate, so text that is not a date ends the save in
                    ' the handler.
                    DDate = Format(SDate.Value, S_Date)

                Else

                    DDate = Format(CDate(DG.Item(16, I).Value), S_Date)

                End If
                If DG.Item(17, I).Value = "" Then

                    DDate1 = Format(SDate.Value, S_Date)

                Else

                    DDate1 = Format(CDate(DG.Item(17, I).Value), S_Date)

                End If

                'T_NumInv=ACC_D,Stock_A(Gather)

                If Val(Total.Text) <> 0.0 Then

                    ' Spreads SolOther minus SolH over the rows by each row's column 13 share of
                    ' Total. With column 13 = 200, SolOther = 50, SolH = 10 and Total = 1000, the
                    ' row gets 200 × 40 / 1000 = 8, rounded to Users_Digits, and this is passed to
                    ' the balance call.
                    T_NumInv = Math.Round(Val(DG.Item(13, I).Value) * (Val(SolOther.Text) - Val(SolH.Text)) _
                       / Val(Total.Text), Users_Digits)

                Else
                    ' A zero Total would make the Double division infinite or NaN, so every row's
                    ' share is 0 instead.
                    T_NumInv = 0.0

                End If

                'Stock_G

                If DG.Item(1, I).Value <> "*" Then

                    ' Unless column 1 is "*", column 3 is replaced by the Stock_A NameA before any
                    ' Stock_G line is written, so the saved Name follows the Stock_A record.
                    DG.Item(3, I).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString

                End If

                'Gather


                If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then

                    ' The Gather text is converted to Boolean by the If. A gathered item gets an
                    ' extra Stock_G line, written between two gather calls: the first call passes
                    ' False and empty detail fields, the second passes True and the row's Mensure,
                    ' Color and type.
                    If Users_Check(11) Then

                        Add_Items_Gather(NumRec, NoInv _
                                         , SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString _
                                         , DG.Item(0, I).Value, "", "", "", Val(DG.Item(8, I).Value), False, SolRet, True, SDate.Value, Pay.Text)
                    Else

                        Add_Items_Gather11(NumRec, NoInv _
                                          , SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString _
                                          , DG.Item(0, I).Value, "", "", Val(DG.Item(7, I).Value), Val(DG.Item(8, I).Value), Val(DG.Item(9, I).Value), False, SolRet, True, SDate.Value, Pay.Text)

                    End If


                    ' SolRet, as it stands after the first gather call, becomes a per-unit value
                    ' by dividing by the active layout's quantity column, 8 or 9. For example, 150
                    ' over a quantity of 3 gives 50; a zero quantity sets it to 0 instead of
                    ' dividing.
                    If Val(DG.Item(8, I).Value) <> 0.0 And Users_Check(11) Then
                        SolRet = Math.Round(SolRet / Val(DG.Item(8, I).Value), Users_Digits)
                    ElseIf Val(DG.Item(9, I).Value) <> 0.0 And Not Users_Check(11) Then
                        SolRet = Math.Round(SolRet / Val(DG.Item(9, I).Value), Users_Digits)
                    Else
                        SolRet = 0.0

                    End If


                    ' The extra line has UPrice set to the per-unit SolRet and Total to quantity ×
                    ' SolRet, rounded (3 × 50 = 150). Discount, VAT, TVAT and SolRet are 0, TypeE
                    ' is 'X' and Gather is True.
                    If Users_Check(11) Then

                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup " _
                                   & ", [NumCode], [Code], [Name], [Serial], [BarCode]" _
                                   & ", [Note], [Mensure], [Color], [Date1], [Date2]" _
                                   & ", [Type], [TypeE], [Discount], [VAT], [Qty]" _
                                   & ", [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" _
                                    & (NumRec) & ", " & (NumP) & ", '" & SqlText(DG.Item(0, I).Value) & "', '" & SqlText(DG.Item(1, I).Value) _
                                    & "', " & (DS.Tables("Stock_A").Rows(0).Item("Number").ToString) _
                                    & ", '" & SqlText(DG.Item(2, I).Value) & "', '" & SqlText(DG.Item(3, I).Value) & "', '" & SqlText(DG.Item(5, I).Value) & "', '" & SqlText(DG.Item(4, I).Value) _
                                    & "', '" & SqlText(DG.Item(15, I).Value) & "', '" & SqlText(DG.Item(6, I).Value) _
                                    & "'" & ", '" & SqlText(DG.Item(7, I).Value) & "', '" & DDate & "', '" & DDate1 _
                                    & "', '" & SqlText(DG.Item(9, I).Value) & "', 'X', 0" _
                                    & ", 0, " & Val(DG.Item(8, I).Value) _
                                    & ", " & SolRet & ", " & Math.Round(Val(DG.Item(8, I).Value) * (SolRet), Users_Digits) _
                                    & ", 0, 0, " & Change_To_String(True))
                    Else

                        ' In the second layout, Serial takes Val of column 7, Type takes Val of
                        ' column 8 and Qty comes from column 9, matching the divisor used above.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup " _
                                    & ", [NumCode], [Code], [Name], [Serial], [BarCode]" _
                                    & ", [Note], [Mensure], [Color], [Date1], [Date2]" _
                                    & ", [Type], [TypeE], [Discount], [VAT], [Qty]" _
                                    & ", [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" _
                                     & (NumRec) & ", " & (NumP) & ", '" & SqlText(DG.Item(0, I).Value) & "', '" & SqlText(DG.Item(1, I).Value) _
                                     & "', " & (DS.Tables("Stock_A").Rows(0).Item("Number").ToString) _
                                     & ", '" & SqlText(DG.Item(2, I).Value) & "', '" & SqlText(DG.Item(3, I).Value) & "', '" & Val(DG.Item(7, I).Value) & "'," _
                                     & " '" & SqlText(DG.Item(4, I).Value) & "', '" & SqlText(DG.Item(15, I).Value) & "', '" & SqlText(DG.Item(5, I).Value) _
                                     & "', '" & SqlText(DG.Item(6, I).Value) & "', '" & DDate & "', '" & DDate1 _
                                     & "', '" & Val(DG.Item(8, I).Value) & "', 'X', 0" _
                                     & ", 0, " & Val(DG.Item(9, I).Value) _
                                     & ", " & SolRet & ", " & Math.Round(Val(DG.Item(9, I).Value) * (SolRet), Users_Digits) _
                                     & ", 0, 0, " & Change_To_String(True))


                    End If

                    If Users_Check(11) Then

                        Add_Items_Gather(NumRec, NoInv _
                                         , SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString _
                                         , DG.Item(0, I).Value, DG.Item(6, I).Value, DG.Item(7, I).Value, DG.Item(9, I).Value, Val(DG.Item(8, I).Value), True, SolRet, True, SDate.Value, Pay.Text)

                    Else

                        Add_Items_Gather11(NumRec, NoInv _
                                         , SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString _
                                         , DG.Item(0, I).Value, DG.Item(5, I).Value, DG.Item(6, I).Value, Val(DG.Item(7, I).Value), Val(DG.Item(8, I).Value), Val(DG.Item(9, I).Value), True, SolRet, True, SDate.Value, Pay.Text)

                    End If

                    ' Moves past the extra line so the item's own line gets the next Num, e.g. 1
                    ' for the gathered line and 2 for the item.
                    NumP = NumP + 1

                End If


                ' Path for every non-empty row, gathered or not. Add_Items_Balance runs first;
                ' then SolRet, as it stands after that call, is added to TSolRet and stored on
                ' this row's Stock_G line.
                If Users_Check(11) Then
                    'Countinu
                    Add_Items_Balance(NoInv, SMoney.Text, CDbl(SolM.Text) _
                                      , T_NumInv, Send, DG.Item(2, I).Value _
                                      , DG.Item(0, I).Value, DG.Item(6, I).Value, DG.Item(7, I).Value, DG.Item(9, I).Value _
                                      , Val(DG.Item(8, I).Value), Val(DG.Item(12, I).Value), Val(DG.Item(13, I).Value) _
                                      , SolRet, NumRec, SDate.Value, Pay.Text)

                    TSolRet = Math.Round(TSolRet + SolRet, Users_Digits)

                    ' Ordinary line: TypeE is empty, and Discount, VAT, Qty, UPrice, Total and
                    ' TVAT come from columns 10, 11, 8, 12, 13 and 14. Gather copies the Stock_A
                    ' flag.
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup " _
                                & ", [NumCode], [Code], [Name], [Serial], [BarCode]" _
                                & ", [Note], [Mensure], [Color], [Date1], [Date2]" _
                                & ", [Type], [TypeE], [Discount], [VAT], [Qty]" _
                                & ", [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" _
                                 & (NumRec) & ", " & (NumP) & ", '" & SqlText(DG.Item(0, I).Value) & "', '" & SqlText(DG.Item(1, I).Value) _
                                 & "', " & (DS.Tables("Stock_A").Rows(0).Item("Number").ToString) _
                                 & ", '" & SqlText(DG.Item(2, I).Value) & "', '" & SqlText(DG.Item(3, I).Value) & "', '" & SqlText(DG.Item(5, I).Value) & "', '" & SqlText(DG.Item(4, I).Value) _
                                 & "', '" & SqlText(DG.Item(15, I).Value) & "', '" & SqlText(DG.Item(6, I).Value) _
                                 & "'" & ", '" & SqlText(DG.Item(7, I).Value) & "', '" & DDate & "', '" & DDate1 _
                                 & "', '" & SqlText(DG.Item(9, I).Value) & "', '', " & Val(DG.Item(10, I).Value) _
                                 & ", " & Val(DG.Item(11, I).Value) _
                                 & "," & " " & Val(DG.Item(8, I).Value) & ", " & Val(DG.Item(12, I).Value) _
                                 & ", " & Val(DG.Item(13, I).Value) _
                                 & ", " & Val(DG.Item(14, I).Value) & ", " & SolRet _
                                 & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))

                    ' A non-zero unit price in column 12 is also recorded in Stock_D. The record
                    ' holds the header SCode, the item code, the document date, the price, the
                    ' currency and its rate, with Type taken from column 9.
                    If Val(DG.Item(12, I).Value) <> 0.0 Then


                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", "" _
                                         & (NumRec) & ", '" & SqlText(SCode.Text) & "', '" & SqlText(DG.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) _
                                         & "', " & Val(DG.Item(12, I).Value) & ", '" & SqlText(SMoney.Text) & "', " & Val(SolM.Text) _
                                         & ", '" & SqlText(DG.Item(9, I).Value) & "'")


                    End If

                Else


                    'Countinu
                    Add_Items_Balance11(NoInv, SMoney.Text, CDbl(SolM.Text) _
                                       , T_NumInv, Send, DG.Item(2, I).Value _
                                       , DG.Item(0, I).Value, DG.Item(5, I).Value, DG.Item(6, I).Value, Val(DG.Item(7, I).Value) _
                                       , Val(DG.Item(8, I).Value), Val(DG.Item(9, I).Value) _
                                       , Val(DG.Item(12, I).Value), Val(DG.Item(13, I).Value), SolRet, NumRec, SDate.Value, Pay.Text)

                    TSolRet = Math.Round(TSolRet + SolRet, Users_Digits)

                    ' In this layout Qty comes from column 9 and Type from Val of column 8;
                    ' Discount, VAT, UPrice, Total and TVAT use the same columns as the first
                    ' layout.
                    Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup " _
                                & ", [NumCode], [Code], [Name], [Serial], [BarCode]" _
                                & ", [Note], [Mensure], [Color], [Date1], [Date2]" _
                                & ", [Type], [TypeE], [Discount], [VAT], [Qty]" _
                                & ", [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" _
                                 & (NumRec) & ", " & (NumP) & ", '" & SqlText(DG.Item(0, I).Value) & "', '" & SqlText(DG.Item(1, I).Value) _
                                 & "', " & (DS.Tables("Stock_A").Rows(0).Item("Number").ToString) _
                                 & ", '" & SqlText(DG.Item(2, I).Value) & "', '" & SqlText(DG.Item(3, I).Value) & "', '" & Val(DG.Item(7, I).Value) & "'," _
                                 & " '" & SqlText(DG.Item(4, I).Value) & "', '" & SqlText(DG.Item(15, I).Value) & "', '" & SqlText(DG.Item(5, I).Value) & "', '" & SqlText(DG.Item(6, I).Value) _
                                 & "', '" & DDate & "', '" & DDate1 & "', '" & Val(DG.Item(8, I).Value) & "', '', " & Val(DG.Item(10, I).Value) _
                                 & ", " & Val(DG.Item(11, I).Value) _
                                 & ", " & Val(DG.Item(9, I).Value) & ", " & Val(DG.Item(12, I).Value) _
                                 & ", " & Val(DG.Item(13, I).Value) _
                                 & ", " & Val(DG.Item(14, I).Value) & ", " & SolRet _
                                 & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))

                    If Val(DG.Item(12, I).Value) <> 0.0 Then


                        ' Here the Stock_D Type is taken from the item's Stock_A Type1 field
                        ' instead of a DG column.
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", "" _
                                         & (NumRec) & ", '" & SqlText(SCode.Text) & "', '" & SqlText(DG.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) _
                                         & "', " & Val(DG.Item(12, I).Value) & ", '" & SqlText(SMoney.Text) & "', " & Val(SolM.Text) _
                                         & ", '" & SqlText(DS.Tables("Stock_A").Rows(0).Item("Type1").ToString) & "'")


                    End If

                End If

                ' Emptied after each row so the next row's Rows.Count check and Rows(0) reads
                ' cannot pick up this record.
                DS.Tables("Stock_A").Clear()

                ' Only rows actually written advance NumP, so skipped empty rows leave no gaps in
                ' Num.
                NumP = NumP + 1

                ' PassGo is only read here. When it is set after the row's writes, a warning names
                ' the item, but the save continues.
                If PassGo Then
                    MsgBox("The product qty " & DG.Item(2, I).Value & " - " & DG.Item(3, I).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                End If
            End If

        Next


        'ACC_A

        KH = 1


        ' Second pass: each DG2 row with a code in column 2 becomes one ACC_E line of voucher
        ' NumQ, numbered by KH.
        For K = 0 To DG2.RowCount - 1 Step 1

            If DG2.Item(2, K).Value <> "" Then

                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(DG2.Item(2, K).Value) & "'", "ACC_A", DS)

                ' Column 11 receives the matching ACC_A Number, or 0 when no account has this
                ' code, and is saved as NumCode.
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    DG2.Item(11, K).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                Else
                    DG2.Item(11, K).Value = 0
                End If

                ' Column 5 decides whether the line is tied to this document. When it is filled,
                ' column 9 becomes NumRec and is stored as NumDoc, so the final ACC_E update
                ' rewrites this line with the header customer. When it is blank, NumDoc is 0.
                If Trim(DG2.Item(5, K).Value) = "" Then
                    DG2.Item(9, K).Value = 0
                End If

                If Trim(DG2.Item(5, K).Value) <> "" Then
                    DG2.Item(9, K).Value = NumRec
                End If

                ' A blank row currency, or one equal to SMoney, takes the header rate SolM and
                ' header currencies and writes RMoney back into column 8. Any other currency uses
                ' the row's rate in column 7 and currencies in columns 6 and 8. bDaen carries the
                ' rate into ACC_E.SolM and Make_HR.
                If DG2.Item(6, K).Value = "" Or DG2.Item(6, K).Value = SMoney.Text Then
                    bDaen = SolM.Text
                    Type2 = SMoney.Text
                    Type1 = RMoney.Text
                    DG2.Item(8, K).Value = Type1
                Else

                    bDaen = DG2.Item(7, K).Value
                    Type2 = DG2.Item(6, K).Value
                    Type1 = DG2.Item(8, K).Value
                End If

                ' If the second currency is still unknown, it is looked up in ACC_Y by the row
                ' currency; with no match, Type1 stays empty.
                If Type1 = "" Then
                    Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SqlText(Type2) & "'", "ACC_Y", DS)
                    If DS.Tables("ACC_Y").Rows.Count > 0 Then Type1 = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                End If

                ' Maden and Daen come from columns 0 and 1, with Abeer False, SNumInv 'Invoices',
                ' NumInv from column 10 and empty customer fields.
                Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode]" _
                                   & ", [Code], [Name], [Maden], [Daen], [Note]" _
                                   & ", [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc]" _
                                   & ", [Type], [NCustomer], [CCode], [Customer], [Date]",
                                    "" & (NumQ) & ", " & (KH) & ", '" & SqlText(Type2) & "', '" & SqlText(Type1) & "', " & (bDaen) _
                                    & ", " & Val(DG2.Item(11, K).Value) & ", '" & SqlText(DG2.Item(2, K).Value) _
                                    & "', '" & SqlText(DG2.Item(3, K).Value) & "', " & Val(DG2.Item(0, K).Value) _
                                    & ", " & Val(DG2.Item(1, K).Value) & ", '" & SqlText(DG2.Item(4, K).Value) _
                                    & "', " & Change_To_String(False) & ", 'Invoices', " & Val(DG2.Item(10, K).Value) _
                                    & ", '" & SqlText(DG2.Item(5, K).Value) & "', " & Val(DG2.Item(9, K).Value) & ", 0, 0" _
                                    & ", '', '', '" & Format(SDate.Value, S_Date) & "'")
                ' Only when Send is set: Make_HR gets the debit amount and True when column 0 is
                ' non-zero, otherwise the credit amount and False. A negative result shows a
                ' credit-limit warning, and the save goes on.
                If Send Then


                    If Val(DG2.Item(0, K).Value) <> 0.0 Then
                        If Make_HR(Val(DG2.Item(0, K).Value), bDaen, Type2, True, DG2.Item(2, K).Value, NumQ, SDate.Value) < 0 Then
                            MsgBox("The account " & DG2.Item(2, K).Value & " - " & DG2.Item(3, K).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                        End If

                    Else

                        If Make_HR(Val(DG2.Item(1, K).Value), bDaen, Type2, False, DG2.Item(2, K).Value, NumQ, SDate.Value) < 0 Then
                            MsgBox("The account " & DG2.Item(2, K).Value & " - " & DG2.Item(3, K).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                        End If

                    End If

                End If

                ' KH advances only for rows written, so ACC_E Num values stay consecutive.
                KH = KH + 1
                ' DS.Clear empties every table in DS, so the next row's ACC_A and ACC_Y lookups
                ' start empty.
                DS.Clear()
            End If

        Next

        'Data_UpDate
        Type2 = ""
        ' Type2 is emptied because it is concatenated into the Stock_F SET list just before
        ' [SSendE], where it adds nothing. Type1 becomes one of two fixed status texts chosen by
        ' Send, and its To_English form fills SSendE on both headers.
        If Send Then

            Type1 = "مرحل"

        Else

            Type1 = "غير مرحل"

        End If

        ' Voucher header: Code 7, NumInv points back at Stock_F record NumRec, and NoInv is stored
        ' as given in NoInvE and through To_Arabic in NoInv. Audit is reset to False; Maden, Daen
        ' and Betwen are written as they stand, not recomputed here.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB _
                        & ", [Code] = 7, [Date] = '" & Format(SDate.Value, S_Date) _
                        & "', [NumRec] = '" & SqlText(NumInv.Text) _
                        & "', [NumInv] = " & NumRec _
                        & ", [NoInvE] = '" & SqlText(NoInv) _
                        & "', [NoInv] = '" & SqlText(To_Arabic(NoInv)) _
                        & "', [Maden] = " & (Maden) _
                        & ", [Daen] = " & (Daen) _
                        & ", [Betwen] = " & (Betwen) _
                        & ", [Money] = '" & SqlText(SMoney.Text) _
                        & "', [RMoney] = '" & SqlText(RMoney.Text) _
                        & "', [SolM] = " & Val(SolM.Text) _
                        & ", [Note] = '" & SqlText(Note.Text) _
                        & "', [Audit] = " & Change_To_String(False) _
                        & ", [SP] = " & Change_To_String(SP.Checked) _
                        & ", [Send] = " & Change_To_String(Send) _
                        & ", [SSend] = '" & (Type1) _
                        & "', [SSendE] = '" & To_English(Type1) _
                        & "', [UserName] = '" & SqlText(Users_UserName) _
                        & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'" _
                        , " Where [Number] = " & NumQ)

        ' Document header: CodeInv 2, and NumRec points at voucher NumQ. SolPay is the value
        ' computed at the start, SolRet is the TSolRet sum, and Audit follows the Audit checkbox.
        Data_UpDate("Stock_F", "[NumB] = " & NumB _
                        & ", [CodeInv] = 2, [Date] = '" & Format(SDate.Value, S_Date) _
                        & "', [NumInv] = '" & SqlText(NumInv.Text) _
                        & "', [NumOrder] = '" & SqlText(NumOrder.Text) _
                        & "', [NumRec] = " & NumQ _
                        & ", [CPay] = 0" & ", [NoInvE] = '" & SqlText(NoInv) _
                        & "', [NoInv] = '" & SqlText(To_Arabic(NoInv)) _
                        & "', [Total] = " & Val(Total.Text) _
                        & ", [SolNet] = " & Val(SolNet.Text) _
                        & ", [SolH] = " & Val(SolH.Text) _
                        & ", [SolOther] = " & Val(SolOther.Text) _
                        & ", [SolD] = " & Val(SolD.Text) _
                        & ", [SolPay] = " & Val(SolPay.Text) _
                        & ", [SolRet] = " & TSolRet _
                        & ", [MVAT] = " & MVAT _
                        & ", [Discount] = " & Val(Discount.Text) _
                        & ", [Money] = '" & SqlText(SMoney.Text) _
                        & "', [RMoney] = '" & SqlText(RMoney.Text) _
                        & "', [SolM] = " & Val(SolM.Text) _
                        & ", [NumCode] = " & NumCode _
                        & ", [Code] = '" & SqlText(SCode.Text) _
                        & "', [Name] = '" & SqlText(SName.Text) _
                        & "', [NCustomer] = " & (NCustomer) _
                        & ", [CCode] = '" & SqlText(CCode.Text) _
                        & "', [Customer] = '" & SqlText(Customer.Text) _
                        & "', [TSaleE] = '" & SqlText(TSale.Text) _
                        & "', [TSale] = '" & SqlText(To_Arabic(TSale.Text)) _
                        & "', [Pay] = '" & SqlText(Pay.Text) _
                        & "', [TPayE] = '" & SqlText(TPay.Text) _
                        & "', [TPay] = '" & SqlText(To_Arabic(TPay.Text)) _
                        & "', [PayTime] = " & Val(PayTime.Text) _
                        & ", [Note] = '" & SqlText(Note.Text) _
                        & "', [SalesMan] = '" & SqlText(SalesMan.Text) _
                        & "', [Audit] = " & Change_To_String(Audit.Checked) _
                        & ", [SP] = " & Change_To_String(SP.Checked) _
                        & ", [Send] = " & Change_To_String(Send) _
                        & ", [SSend] = '" & (Type1) _
                        & "', " & Type2 _
                        & "[SSendE] = '" & To_English(Type1) _
                        & "', [UserName] = '" & SqlText(Users_UserName) _
                        & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'" _
                        , " Where [Number] = " & NumRec)



        ' Every ACC_E line tied to this document by NumDoc = NumRec takes the header's NumCode,
        ' SCode, SName and NumInv.Text, whichever voucher it belongs to.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode _
                      & ", [Code] = '" & SqlText(SCode.Text) _
                      & "', [Name] = '" & SqlText(SName.Text) _
                      & "', [SNumDoc] = '" & SqlText(NumInv.Text) & "'", " Where [NumDoc] = " & NumRec)


        'Audit

        Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)

        ' ACC_E.Number holds the owning ACC_D Number (NumQ when inserted above), so each tied line
        ' clears Audit on its voucher. A voucher with several tied lines is updated once per line.
        For KK = 0 To DS.Tables("ACC_E").Rows.Count - 1 Step 1

            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False) _
                        , " Where [Number] = " & DS.Tables("ACC_E").Rows(KK).Item(0).ToString)

        Next

        ' Emptied before Majed runs, so no lookup result from this save stays in DS.
        DS.Clear()
        Majed()

        Me.Cursor = Cursors.Default

        ' The title shows the user name and the document's NumB once every write has gone through.
        Me.Text = "Delivery Note / " & Users_UserName & " - " & NumB
        ' Keeps the success path from falling into the handler below.
        Exit Sub
SS_Save_Err:
        ' Restores the cursor, reports the error text and sets Ok to False. Records written before
        ' the failure are not undone here, and this method never sets Ok on success.
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Builds text for quoted SQL literals: "" &amp; Value turns Nothing into "", and every single
    ''' quote is doubled, so it's becomes it''s and stays inside its quotes.
    ''' </summary>
    Private Function SqlText(ByVal Value As Object) As String
        Return ("" & Value).Replace("'", "''")
    End Function


End Class
