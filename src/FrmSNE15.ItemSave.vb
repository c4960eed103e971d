' Saves a return document in one pass. It first adjusts SolPay, then makes sure a Stock_F header
' (NumRec) and an ACC_D header (NumQ) exist. Each filled DG row becomes Stock_G lines, adding any
' missing Stock_A, Stock_V and Stock_W records on the way. Each filled DG2 row becomes an ACC_E
' line. Both headers are then rewritten with the totals gathered in the loops. Users_Check(11)
' picks one of two DG column layouts throughout, and any runtime error lands in the single
' handler, which sets Ok to False.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Partial Public Class FrmSNE15
    Inherits Form

    ''' <summary>
    ''' Relies on NoInv, NumB, ACC_D_NumB, NumRec and NumQ being set by the caller; NumRec and NumQ
    ''' may be zero for a document not yet stored.
    ''' </summary>
    Private Sub SS_Save()
        ' Any runtime error, such as a failed CDate, CDbl or CBool, or a missing Rows(0), jumps to
        ' SS_Save_Err; writes already made before the error are left in place by the handler.
        On Error GoTo SS_Save_Err

        Me.Cursor = Cursors.WaitCursor

        ' All four names are String in VB.NET; SS stays empty and is only passed to
        ' Read_NumB_ACC_D.
        Dim S, SS, tSSend, tDateE As String

        Dim tDateP As String = ""
        Dim tStockP As String = ""
        S = ""
        SS = ""

        ' SolPay is rebuilt in two steps: first the value returned by
        ' RemoveItemsAndAccountsBalance for the current SolPay, then SolD is added; for a return
        ' of 100 and SolD of 20 the field ends at 120, and Val treats blank text as 0.
        SolPay.Text = RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))
        SolPay.Text = Val(SolPay.Text) + Val(SolD.Text)

        Dim Tot, v As Double

        Dim i, k As Integer

        ' A zero NumRec means no Stock_F header yet, so a fresh NumB is read and Add_Rec_Empty
        ' supplies the header number that every Stock_G and Stock_D row below is keyed to.
        If NumRec = 0 Then
            Read_NumB_Stock_F(NoInv, NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        ' Same pattern for the journal header: NumQ becomes the Number of the ACC_D row and the
        ' [Number] of every ACC_E line written later.
        If NumQ = 0 Then
            Read_NumB_ACC_D(NoInv, ACC_D_NumB, SS)
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If

        Dim Bo As Double
        Dim MR, Ma As String

        ' SolRet sums the per-row Bo values, rounded to Users_Digits at each step, and is stored
        ' in Stock_F at the end.
        Dim SolRet As Double

        SolRet = 0
        ' NumP numbers the Stock_G lines from 1; a Gather row consumes two numbers, one for its
        ' header line and one for its normal line.
        NumP = 1
        For k = 0 To DG.RowCount - 1
            ' A blank or Nothing code cell compares equal to "" in VB, so such rows are skipped
            ' and write nothing.
            If DG.Item(2, k).Value <> "" Then

                ' The item is looked up by code; only when it is absent are its Stock_V and
                ' Stock_W entries (matched by the names in columns 0 and 1) and a new Stock_A row
                ' created.
                Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(DG.Item(2, k).Value) & "'", "Stock_A", DS)

                If DS.Tables("Stock_A").Rows.Count = 0 Then
                    DS.Tables("Stock_A").Clear()
                    Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText(DG.Item(0, k).Value) & "'", "Stock_V", DS)
                    If DS.Tables("Stock_V").Rows.Count = 0 Then
                        ' Read_SCode_Stock gives the code for the new Stock_V row, and that row is
                        ' then filled in by the Number returned from Add_Rec_Empty.
                        tStockP = Read_SCode_Stock("Stock_V")

                        T_NumRec = Add_Rec_Empty(17, "Stock_V")
                        Data_UpDate("Stock_V", "[Code] = '" & SqlText(tStockP) & "', [Name] = '" & SqlText(DG.Item(0, k).Value) & "'", " Where [Number] = " & T_NumRec)
                    End If

                    DS.Tables("Stock_V").Clear()

                    Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText(DG.Item(1, k).Value) & "'", "Stock_W", DS)
                    If DS.Tables("Stock_W").Rows.Count = 0 Then
                        tStockP = Read_SCode_Stock("Stock_W")

                        T_NumRec = Add_Rec_Empty(17, "Stock_W")
                        Data_UpDate("Stock_W", "[Code] = '" & SqlText(tStockP) & "', [Name] = '" & SqlText(DG.Item(1, k).Value) & "'", " Where [Number] = " & T_NumRec)
                    Else
                        ' An existing Stock_W row supplies its code and number instead; T_NumRec
                        ' takes the Number string through implicit conversion.
                        tStockP = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                        T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                    End If


                    DS.Tables("Stock_W").Clear()

                    tNumInv = Add_Rec_Empty(1, "Stock_A")


                    ' With Users_Check(11) true, Mensure and Color come from columns 6 and 7 and
                    ' Type1 from column 9; otherwise they come from columns 5 and 6 and Type1 is
                    ' not written.
                    If Users_Check(11) Then
                        Data_UpDate("Stock_A", "[Code] = '" & SqlText(DG.Item(2, k).Value) & "', " & "[NameA] = '" & SqlText(DG.Item(3, k).Value) & "', " & "[SGroup] = '" & SqlText(DG.Item(1, k).Value) & "', " & "[Mensure] = '" & SqlText(DG.Item(6, k).Value) & "', " & "[Color] = '" & SqlText(DG.Item(7, k).Value) & "', " & "[Money] = '" & SqlText(SMoney.Text) & "', " & "[RMoney] = '" & SqlText(RMoney.Text) & "', " & "[Type1] = '" & SqlText(DG.Item(9, k).Value) & "', " & "[Serial1] = '" & SqlText(DG.Item(4, k).Value) & "'", " Where [Number] = " & tNumInv)
                    Else
                        Data_UpDate("Stock_A", "[Code] = '" & SqlText(DG.Item(2, k).Value) & "', " & "[NameA] = '" & SqlText(DG.Item(3, k).Value) & "', " & "[SGroup] = '" & SqlText(DG.Item(1, k).Value) & "', " & "[Mensure] = '" & SqlText(DG.Item(5, k).Value) & "', " & "[Color] = '" & SqlText(DG.Item(6, k).Value) & "', " & "[Money] = '" & SqlText(SMoney.Text) & "', " & "[RMoney] = '" & SqlText(RMoney.Text) & "', " & "[Serial1] = '" & SqlText(DG.Item(4, k).Value) & "'", " Where [Number] = " & tNumInv)
                    End If
                    ' Re-reading by code loads the new record, so Rows(0) of Stock_A is available
                    ' for the rest of this row.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(DG.Item(2, k).Value) & "'", "Stock_A", DS)

                End If

                ' An empty date cell falls back to the document date SDate; a non-empty one goes
                ' through CDate, so unparsable text ends in the error handler.
                If DG.Item(16, k).Value = "" Then
                    tDateP = Format(SDate.Value, S_Date)
                Else
                    tDateP = Format(CDate(DG.Item(16, k).Value), S_Date)
                End If

                If DG.Item(17, k).Value = "" Then
                    tDateE = Format(SDate.Value, S_Date)
                Else
                    tDateE = Format(CDate(DG.Item(17, k).Value), S_Date)
                End If

                ' v gives this row its share of (SolOther - SolH) in proportion to column 13
                ' against Total; with column 13 at 50, SolOther 30, SolH 10 and Total 200, v = 50
                ' * 20 / 200 = 5. A zero Total gives 0 instead of dividing.
                If Val(Total.Text) <> 0 Then
                    v = Math.Round(Val(DG.Item(13, k).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                Else
                    v = 0
                End If

                ' Rows whose column 1 is not "*" have their displayed name replaced by the stored
                ' NameA.
                If DG.Item(1, k).Value <> "*" Then
                    DG.Item(3, k).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                End If

                ' The Gather flag is read as text and passed to CBool, which accepts "True" or
                ' "False"; an empty value raises an error.
                If CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString) Then
                    If Users_Check(11) Then
                        ' The first call passes False and Bo, and the second call at the end of
                        ' this block passes True, so the two calls bracket the Stock_G header line
                        ' written in between.
                        Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DG.Item(0, k).Value, "", "", "", Val(DG.Item(8, k).Value), False, Bo, True, SDate.Value, Pay.Text)
                    Else
                        Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DG.Item(0, k).Value, "", "", Val(DG.Item(7, k).Value), Val(DG.Item(8, k).Value), Val(DG.Item(9, k).Value), False, Bo, True, SDate.Value, Pay.Text)
                    End If


                    ' Bo is turned into a per-unit amount by dividing by the quantity column of
                    ' the active layout (8 or 9); for example, 120 over a quantity of 4 gives 30,
                    ' and a zero quantity gives 0.
                    If Val(DG.Item(8, k).Value) <> 0 And Users_Check(11) Then
                        Bo = Math.Round(Bo / Val(DG.Item(8, k).Value), Users_Digits)
                    ElseIf Val(DG.Item(9, k).Value) <> 0 And Not Users_Check(11) Then
                        Bo = Math.Round(Bo / Val(DG.Item(9, k).Value), Users_Digits)
                    Else
                        Bo = 0
                    End If

                    If Users_Check(11) Then
                        ' The Gather header line is marked with TypeE 'X', zero Discount, VAT,
                        ' TVAT and SolRet, and Total = quantity * Bo.
                        Data_Insert("Stock_G", _
                    "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                    NumRec & ", " & NumP & ", '" & SqlText(DG.Item(0, k).Value) & "', '" & SqlText(DG.Item(1, k).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(DG.Item(2, k).Value) & "', '" & SqlText(DG.Item(3, k).Value) & "', '" & SqlText(DG.Item(5, k).Value) & "', '" & SqlText(DG.Item(4, k).Value) & "', '" & SqlText(DG.Item(15, k).Value) & "', '" & SqlText(DG.Item(6, k).Value) & "'" & ", '" & SqlText(DG.Item(7, k).Value) & "', '" & tDateP & "', '" & tDateE & "', '" & SqlText(DG.Item(9, k).Value) & "', 'X', 0, 0, " & Val(DG.Item(8, k).Value) & ", " & Bo & ", " & Math.Round(Val(DG.Item(8, k).Value) * Bo, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                    Else
                        ' In this layout, column 7 is written into Serial and column 8 into Type
                        ' as numbers, and the quantity comes from column 9.
                        Data_Insert("Stock_G", _
                    "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                    NumRec & ", " & NumP & ", '" & SqlText(DG.Item(0, k).Value) & "', '" & SqlText(DG.Item(1, k).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(DG.Item(2, k).Value) & "', '" & SqlText(DG.Item(3, k).Value) & "', '" & Val(DG.Item(7, k).Value) & "'," & " '" & SqlText(DG.Item(4, k).Value) & "', '" & SqlText(DG.Item(15, k).Value) & "', '" & SqlText(DG.Item(5, k).Value) & "', '" & SqlText(DG.Item(6, k).Value) & "', '" & tDateP & "', '" & tDateE & "', '" & Val(DG.Item(8, k).Value) & "', 'X', 0, 0, " & Val(DG.Item(9, k).Value) & ", " & Bo & ", " & Math.Round(Val(DG.Item(9, k).Value) * Bo, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                    End If
                    If Users_Check(11) Then
                        Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DG.Item(0, k).Value, DG.Item(6, k).Value, DG.Item(7, k).Value, DG.Item(9, k).Value, Val(DG.Item(8, k).Value), True, Bo, True, SDate.Value, Pay.Text)
                    Else
                        Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, DG.Item(0, k).Value, DG.Item(5, k).Value, DG.Item(6, k).Value, Val(DG.Item(7, k).Value), Val(DG.Item(8, k).Value), Val(DG.Item(9, k).Value), True, Bo, True, SDate.Value, Pay.Text)
                    End If

                    ' Advancing NumP here keeps the normal line written below from sharing the Num
                    ' of the Gather header line.
                    NumP = NumP + 1
                End If

                If Users_Check(11) Then
                    ' This is the normal line for every row. Discount, VAT, UPrice, Total and TVAT
                    ' come from columns 10 to 14, SolRet holds this row's Bo, and Gather copies
                    ' the Stock_A flag.
                    Add_Items_Balance(NoInv, SMoney.Text, SolM.Text, v, Send, DG.Item(2, k).Value, DG.Item(0, k).Value, DG.Item(6, k).Value, DG.Item(7, k).Value, DG.Item(9, k).Value, Val(DG.Item(8, k).Value), Val(DG.Item(12, k).Value), Val(DG.Item(13, k).Value), Bo, NumRec, SDate.Value, Pay.Text)

                    SolRet = Math.Round(SolRet + Bo, Users_Digits)

                    Data_Insert("Stock_G", _
                    "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                    NumRec & ", " & NumP & ", '" & SqlText(DG.Item(0, k).Value) & "', '" & SqlText(DG.Item(1, k).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(DG.Item(2, k).Value) & "', '" & SqlText(DG.Item(3, k).Value) & "', '" & SqlText(DG.Item(5, k).Value) & "', '" & SqlText(DG.Item(4, k).Value) & "', '" & SqlText(DG.Item(15, k).Value) & "', '" & SqlText(DG.Item(6, k).Value) & "'" & ", '" & SqlText(DG.Item(7, k).Value) & "', '" & tDateP & "', '" & tDateE & "', '" & SqlText(DG.Item(9, k).Value) & "', '', " & Val(DG.Item(10, k).Value) & ", " & Val(DG.Item(11, k).Value) & "," & " " & Val(DG.Item(8, k).Value) & ", " & Val(DG.Item(12, k).Value) & ", " & Val(DG.Item(13, k).Value) & ", " & Val(DG.Item(14, k).Value) & ", " & Bo & ", " & Change_To_String(CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)))

                    '٩٩
                    If Val(DG.Item(12, k).Value) <> 0 Then

                        ' A price record goes to Stock_D only when the unit price in column 12 is
                        ' non-zero. It pairs the document code SCode with the item code, and its
                        ' Type comes from column 9.
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SqlText(SCode.Text) & "', '" & SqlText(DG.Item(2, k).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(DG.Item(12, k).Value) & ", '" & SqlText(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & SqlText(DG.Item(9, k).Value) & "'")
                    End If
                Else
                    ' Second layout: the quantity moves to column 9, and column 7 and column 8 are
                    ' passed as numbers.
                    Add_Items_Balance11(NoInv, SMoney.Text, SolM.Text, v, Send, DG.Item(2, k).Value, DG.Item(0, k).Value, DG.Item(5, k).Value, DG.Item(6, k).Value, Val(DG.Item(7, k).Value), Val(DG.Item(8, k).Value), Val(DG.Item(9, k).Value), Val(DG.Item(12, k).Value), Val(DG.Item(13, k).Value), Bo, NumRec, SDate.Value, Pay.Text)
                    SolRet = Math.Round(SolRet + Bo, Users_Digits)

                    Data_Insert("Stock_G", _
                                 "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                             NumRec & ", " & NumP & ", '" & SqlText(DG.Item(0, k).Value) & "', '" & SqlText(DG.Item(1, k).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(DG.Item(2, k).Value) & "', '" & SqlText(DG.Item(3, k).Value) & "', '" & Val(DG.Item(7, k).Value) & "'," & " '" & SqlText(DG.Item(4, k).Value) & "', '" & SqlText(DG.Item(15, k).Value) & "', '" & SqlText(DG.Item(5, k).Value) & "', '" & SqlText(DG.Item(6, k).Value) & "', '" & tDateP & "', '" & tDateE & "', '" & Val(DG.Item(8, k).Value) & "', '', " & Val(DG.Item(10, k).Value) & ", " & Val(DG.Item(11, k).Value) & ", " & Val(DG.Item(9, k).Value) & ", " & Val(DG.Item(12, k).Value) & ", " & Val(DG.Item(13, k).Value) & ", " & Val(DG.Item(14, k).Value) & ", " & Bo & ", " & Change_To_String(CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)))

                    '٩٩
                    If Val(DG.Item(12, k).Value) <> 0 Then

                        ' Here the Stock_D Type comes from the Stock_A Type1 field, because this
                        ' layout has no type column to read.
                        Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SqlText(SCode.Text) & "', '" & SqlText(DG.Item(2, k).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(DG.Item(12, k).Value) & ", '" & SqlText(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & SqlText(DS.Tables("Stock_A").Rows(0).Item("Type1").ToString) & "'")
                    End If
                End If
                ' Clearing the Stock_A table before the next row's lookup keeps the Rows(0) reads
                ' tied to the current row's item.
                DS.Tables("Stock_A").Clear()

                NumP = NumP + 1

                ' The negative-quantity warning is shown after the row is already written; saving
                ' continues.
                If PassGo Then
                    MsgBox("The product qty " & DG.Item(2, k).Value & " - " & DG.Item(3, k).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                End If
            End If
        Next k

        ' j numbers the ACC_E lines from 1 in DG2 order.
        j = 1

        For k = 0 To DG2.RowCount - 1
            If DG2.Item(2, k).Value <> "" Then
                ' Column 11 receives the ACC_A Number for the account code, or 0 when no account
                ' matches, and becomes [NumCode] of the line.
                Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & SqlText(DG2.Item(2, k).Value) & "'", "ACC_A", DS)
                If DS.Tables("ACC_A").Rows.Count > 0 Then
                    DG2.Item(11, k).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                Else
                    DG2.Item(11, k).Value = 0
                End If
                ' Column 9 links the line to this document: it holds NumRec when column 5 has text
                ' and 0 otherwise, and is written as [NumInv].
                If Trim(DG2.Item(5, k).Value) = "" Then
                    DG2.Item(9, k).Value = 0
                End If
                If Trim(DG2.Item(5, k).Value) <> "" Then
                    DG2.Item(9, k).Value = NumRec
                End If

                ' A blank currency, or one equal to SMoney, uses the document rate SolM and
                ' currencies and overwrites column 8. Otherwise the row's own rate (column 7) and
                ' currencies are used, and CDbl raises an error on blank text.
                If DG2.Item(6, k).Value = "" Or DG2.Item(6, k).Value = SMoney.Text Then
                    Bo = CDbl(SolM.Text)
                    MR = SMoney.Text
                    Ma = RMoney.Text
                    DG2.Item(8, k).Value = Ma

                Else
                    Bo = CDbl(DG2.Item(7, k).Value)
                    MR = DG2.Item(6, k).Value
                    Ma = DG2.Item(8, k).Value
                End If

                ' The ACC_Y row for currency MR, when there is one, fills the gap with its RMoney.
                If Ma = "" Then
                    ' Only when no second currency is known is the ACC_Y row for MR consulted;
                    ' with no such row, Ma stays empty.
                    Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SqlText(MR) & "'", "ACC_Y", DS)
                    If DS.Tables("ACC_Y").Rows.Count > 0 Then Ma = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                End If


                ' Each line stores debit from column 0 and credit from column 1 under NumQ with
                ' Type 'Invoices', and NumDoc is written as 0.
                Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", _
                            NumQ & ", " & j & ", '" & SqlText(MR) & "', '" & SqlText(Ma) & "', " & Bo & ", " & Val(DG2.Item(11, k).Value) & ", '" & SqlText(DG2.Item(2, k).Value) & "', '" & SqlText(DG2.Item(3, k).Value) & "', " & Val(DG2.Item(0, k).Value) & ", " & Val(DG2.Item(1, k).Value) & ", '" & SqlText(DG2.Item(4, k).Value) & "', " & Change_To_String(False) & ", 'Invoices', " & Val(DG2.Item(10, k).Value) & ", '" & SqlText(DG2.Item(5, k).Value) & "', " & Val(DG2.Item(9, k).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'")
                If Send Then
                    If Val(DG2.Item(0, k).Value) <> 0 Then
                        ' Posting uses the debit amount with True when it is non-zero, otherwise
                        ' the credit amount with False; a negative result only raises the
                        ' credit-limit warning.
                        Tot = Make_HR(Val(DG2.Item(0, k).Value), Bo, MR, True, DG2.Item(2, k).Value, NumQ, SDate.Value)
                        If Tot < 0 Then
                            MsgBox("The account " & DG2.Item(2, k).Value & " - " & DG2.Item(3, k).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                        End If
                    Else
                        Tot = Make_HR(Val(DG2.Item(1, k).Value), Bo, MR, False, DG2.Item(2, k).Value, NumQ, SDate.Value)
                        If Tot < 0 Then
                            MsgBox("The account " & DG2.Item(2, k).Value & " - " & DG2.Item(3, k).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                        End If
                    End If
                End If
                j = j + 1
                ' DS.Clear empties every table in DS, so the ACC_A and ACC_Y lookups of the next
                ' row start from nothing.
                DS.Clear()
            End If
        Next k

        ' tSSend stays empty, so its concatenation into the Stock_F update adds nothing.
        tSSend = ""

        ' S holds one of two status labels chosen by Send; it is stored as-is in [SSend] and
        ' through To_English in [SSendE].
        If Send Then
            S = "مرحل"
        Else
            S = "غير مرحل"
        End If

        ' The journal header gets Code 7 and [NumInv] = NumRec, tying it to the Stock_F header.
        ' Maden, Daen, Betwen and MVAT come from fields that SS_Save itself does not compute.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Code] = 7, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = '" & SqlText(NumInv.Text) & "', [NumInv] = " & NumRec & ", [NoInvE] = '" & SqlText(NoInv) & "', [NoInv] = '" & SqlText(To_Arabic(NoInv)) & "', [Maden] = " & Maden & ", [Daen] = " & Daen & ", [Betwen] = " & Betwen & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [Note] = '" & SqlText(Note.Text) & "', [Audit] = " & Change_To_String(False) & ", [SP] = " & Change_To_String(SP.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & S & "', [SSendE] = '" & To_English(S) & "', [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ)

        ' The stock header gets CodeInv 2 and [NumRec] = NumQ as the reverse link. It also stores
        ' the SolPay adjusted at the start and the SolRet summed in the item loop.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 2, [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = '" & SqlText(NumInv.Text) & "', [NumOrder] = '" & SqlText(NumOrder.Text) & "', [NumRec] = " & NumQ & ", [CPay] = 0, [NoInvE] = '" & SqlText(NoInv) & "', [NoInv] = '" & SqlText(To_Arabic(NoInv)) & "', [Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolOther] = " & Val(SolOther.Text) & ", [SolD] = " & Val(SolD.Text) & ", [SolPay] = " & Val(SolPay.Text) & ", [SolRet] = " & SolRet & ", [MVAT] = " & MVAT & ", [Discount] = " & Val(Discount.Text) & ", [Money] = '" & SqlText(SMoney.Text) & "', [RMoney] = '" & SqlText(RMoney.Text) & "', [SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "', [NCustomer] = " & NCustomer & ", [CCode] = '" & SqlText(CCode.Text) & "', [Customer] = '" & SqlText(Customer.Text) & "', [TSaleE] = '" & SqlText(TSale.Text) & "', [TSale] = '" & SqlText(To_Arabic(TSale.Text)) & "', [Pay] = '" & SqlText(Pay.Text) & "', [TPayE] = '" & SqlText(TPay.Text) & "', [TPay] = '" & SqlText(To_Arabic(TPay.Text)) & "', [PayTime] = " & Val(PayTime.Text) & ", [Note] = '" & SqlText(Note.Text) & "', [SalesMan] = '" & SqlText(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [SP] = " & Change_To_String(SP.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & S & "', " & tSSend & "[SSendE] = '" & To_English(S) & "', [UserName] = '" & SqlText(Users_UserName) & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        ' ACC_E rows whose NumDoc equals NumRec receive the document's code, name and number; the
        ' lines inserted above carry NumDoc 0, so they are not among them.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", [Code] = '" & SqlText(SCode.Text) & "', [Name] = '" & SqlText(SName.Text) & "', [SNumDoc] = '" & SqlText(NumInv.Text) & "'", " Where [NumDoc] = " & NumRec)

        ' For each of those ACC_E rows, the ACC_D row whose Number equals that row's Number has
        ' Audit cleared.
        Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        For i = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(i).Item("Number").ToString)
        Next i
        DS.Clear()


        ' Majed runs only after all header and line writes have finished.
        Majed()

        Me.Cursor = Cursors.Default

        Me.Text = "Return List / " & Users_UserName & " - " & NumB

        Exit Sub
' The handler restores the cursor and reports the message; Ok = False lets the caller see the
' failure, and it is set only on this path.
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Convert.ToString turns Nothing or DBNull into "", and each single quote is doubled, so "a'b"
    ''' becomes "a''b" inside the quoted SQL literals built above.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function
End Class
