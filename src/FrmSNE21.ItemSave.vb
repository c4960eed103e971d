Imports System.Data.SQLite
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Imaging
Imports System.Data.SqlClient

Partial Public Class FrmSNE21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the point-of-sale invoice on screen: it posts each item line from DG1 to Stock_G, the
    ''' account lines from DG2 to ACC_E, then fills in the invoice's ACC_D and Stock_F rows. On a
    ''' new invoice, NumRec (the Stock_F row) and NumQ (the ACC_D row) start at zero and are created
    ''' first, so every later write can be keyed on them. Pending rows in OldDG are moved to the top
    ''' of DG1 and totals are recomputed before any item is written. Both header rows store each
    ''' other's number, NumRec in ACC_D.NumInv and NumQ in Stock_F.NumRec, linking the stock and
    ''' accounting sides.
    ''' </summary>
    Private Sub SS_Save()
        ' Any runtime error jumps to SS_Save_Err, so rows already inserted or updated before the
        ' failure stay in the database and the rest of the save is skipped.
        On Error GoTo SS_Save_Err
        Dim I As Integer
        Cursor = Cursors.WaitCursor
        Dim DateW As String
        Dim DateW1 As String
        Dim MoneyR As String = ""
        Dim MoneyA As String = ""
        DateW = ""
        DateW1 = ""
        Dim SumSol As Double
        Dim SN As Double
        Dim CBalance As Double

        ' An unposted save (Send False) zeroes these payment totals, and they are written as zeros
        ' into Stock_F near the end.
        If Send = False Then
            SolD = 0 : SolPay = 0 : Payment = 0 : PCash = 0 : PCredit = 0 : PDebit = 0
        End If
        ' Runs with the current NumRec and NumQ before anything is written, so on a new invoice
        ' both arguments are still zero.
        Call Module7.RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, 0)
        '--------------------------------------------------------------------------------------------------
        If NumRec = 0 Then
            ' Only a new invoice gets a document number: Shift 4 uses the output series, keyed by
            ' the typed invoice number, and every other payment type uses series 8 plus a pay-time
            ' lookup.
            If Send = False Then
                If TPay.Text = "Shift 4" Then
                    Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Read_NumB_Stock_F("8", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

                End If
            Else
                If Send Then
                    If TPay.Text = "Shift 4" Then
                        Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                    Else
                        ' A posted save uses the Send variant of the numbering read, which also
                        ' receives the typed invoice number.
                        Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                        Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)

                    End If
                End If

            End If
            ' NumRec becomes the Stock_F row number, and the final Stock_F update and every
            ' Stock_G and Stock_D line are keyed on it.
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        '-------------------------------------------------------------------------------------------------
        If NumQ = 0 Then
            If TPay.Text = "Shift 4" Then
                ' DateW1 is still empty at this point, because the dates are only formatted inside
                ' the item loop.
                Read_NumB_ACC_D("إخراج", ACC_D_NumB, DateW1)
            Else
                Read_NumB_ACC_D("نقاط البيع", ACC_D_NumB, DateW1)
            End If


            ' NumQ becomes the ACC_D row number that every ACC_E line and the closing ACC_D update
            ' refer to.
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If
        '---------------------------------------------------------------------------------------------------
        CBalance = 0
        ' NumP numbers the Stock_G lines from 1 and rises once per stored line, not once per grid
        ' row.
        NumP = 1
        With OldDG
            ' Each OldDG row is inserted at the same index in DG1, so the pending rows keep their
            ' order and land above DG1's existing rows, copying columns 0 to 18.
            For I = 0 To .RowCount - 1
                '*****************************************************************************************
                DG1.Rows.Insert(I)
                DG1.Item(0, I).Value = .Item(0, I).Value
                DG1.Item(1, I).Value = .Item(1, I).Value
                DG1.Item(2, I).Value = .Item(2, I).Value
                DG1.Item(3, I).Value = .Item(3, I).Value
                DG1.Item(4, I).Value = .Item(4, I).Value
                DG1.Item(5, I).Value = .Item(5, I).Value
                DG1.Item(6, I).Value = .Item(6, I).Value
                DG1.Item(7, I).Value = .Item(7, I).Value
                DG1.Item(8, I).Value = .Item(8, I).Value
                DG1.Item(9, I).Value = .Item(9, I).Value
                DG1.Item(10, I).Value = .Item(10, I).Value
                DG1.Item(11, I).Value = .Item(11, I).Value
                DG1.Item(12, I).Value = .Item(12, I).Value
                DG1.Item(13, I).Value = .Item(13, I).Value
                DG1.Item(14, I).Value = .Item(14, I).Value
                DG1.Item(15, I).Value = .Item(15, I).Value
                DG1.Item(16, I).Value = .Item(16, I).Value
                DG1.Item(17, I).Value = .Item(17, I).Value
                DG1.Item(18, I).Value = .Item(18, I).Value
                '*****************************************************************************************
            Next

            ' RowCount is read once when the loop starts and row 0 is removed each time, so all of
            ' the copied rows are cleared from OldDG.
            For I = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With
        ' Totals are recomputed after the merge, so Total, SolOther and SolH read below include
        ' the rows just moved in.
        Call SumNumbers(1, False)
        Call SumNumbers(2, True)
        '------------------------------------------------------------------- 
        'حفظ الحركات
        With DG1
            For I = 0 To .RowCount - 1
                ' Rows with an empty item code are skipped entirely and use up no NumP.
                If .Item(2, I).Value <> "" Then
                    Call Read_To_DataSet_P("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, "" & .Item(2, I).Value)
                    DateW = Format(SDate.Value, S_Date)
                    DateW1 = Format(SDate.Value, S_Date)
                    If Val(Total.Text) <> 0 Then
                        ' Each line's share of the extra charge, net of SolH, is split in
                        ' proportion to its column 13 value, for example 50 × (20 − 5) / 200 =
                        ' 3.75, and it is 0 when Total is 0.
                        SumSol = (Val(.Item(13, I).Value) * (Val(SolOther.Text) - Val(SolH.Text))) / Val(Total.Text)
                        SumSol = Math.Round(SumSol, Users_Digits)
                    Else
                        SumSol = 0
                    End If
                    ' A line marked "*" in column 1 keeps its typed name; any other line takes the
                    ' name stored in Stock_A.
                    If .Item(1, I).Value <> "*" Then
                        .Item(3, I).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    End If
                    ' The Gather text from Stock_A is converted to Boolean. If the code is missing
                    ' from Stock_A, Rows(0) raises and the save ends through the error handler.
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then '************* Gather ***************
                        ' Users_Check(11) picks the grid layout: when true, column 8 is the
                        ' quantity and column 9 the type; otherwise column 7 is a serial-like
                        ' value, column 8 the type and column 9 the quantity.
                        If Users_Check(11) Then
                            Add_Items_Gather(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, I).Value, "", "", "", Val(.Item(8, I).Value), False, SN, True, SDate.Value, Pay)
                        Else
                            Add_Items_Gather11(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, I).Value, "", "", Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), False, SN, True, SDate.Value, Pay)
                        End If

                        ' SN, as it stands after the gather call, is turned into a per-unit value
                        ' by dividing by the line quantity, for example 30 / 4 = 7.5, and it
                        ' becomes 0 when the quantity is 0.
                        If Val(.Item(8, I).Value) <> 0 And Users_Check(11) Then
                            SN = Math.Round(SN / Val(.Item(8, I).Value), Users_Digits)
                        Else
                            If (Val(.Item(9, I).Value) <> 0) And (Users_Check(11) = False) Then
                                SN = Math.Round(SN / Val(.Item(9, I).Value), Users_Digits)
                            Else
                                SN = 0
                            End If
                        End If

                        ' A gathered item first gets its own Stock_G header line with TypeE 'X',
                        ' no discount or VAT, UPrice SN and Total quantity × SN.
                        If Users_Check(11) Then
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7, @P8, '" & DateW & "', '" & DateW1 & "', @P9, 'X', 0, 0, " & Val(.Item(8, I).Value) & ", " & SN & ", " & Math.Round(Val(.Item(8, I).Value) * SN, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(5, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value)
                        Else
                            ' This layout writes column 7 as Serial and column 8 as Type, and
                            ' takes the quantity from column 9.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, I).Value) & "'," & " @P4, @P5, @P6, @P7, '" & DateW & "', '" & DateW1 & "', '" & Val(.Item(8, I).Value) & "', 'X', 0, 0, " & Val(.Item(9, I).Value) & ", " & SN & ", " & Math.Round(Val(.Item(9, I).Value) * SN, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(5, I).Value, .Item(6, I).Value)
                        End If
                        ' The second gather call passes True and the line's own serial, note and
                        ' type columns, after the header line has been written.
                        If Users_Check(11) Then
                            Add_Items_Gather(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), True, SN, True, SDate.Value, Pay)
                        Else
                            Add_Items_Gather11(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), True, SN, True, SDate.Value, Pay)
                        End If

                        ' The header line takes one Num, so the item's own line below is numbered
                        ' after it.
                        NumP = NumP + 1
                    End If
                    '****************************************************************************
                    If Users_Check(11) Then
                        ' SN is passed in again here, and its value after this call is what is
                        ' added to CBalance and stored as the line's SolRet.
                        Add_Items_Balance("نقاط البيع", SMoney.Text, SolM.Text, SumSol, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), SN, NumRec, SDate.Value, Pay)
                        ' CBalance is the running sum of the lines' SN values, and it is saved as
                        ' Stock_F.SolRet.
                        CBalance = Math.Round(CBalance + SN, Users_Digits)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7, @P8, '" & DateW & "', '" & DateW1 & "', @P9, '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & SN & ", " & Change_To_String(CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(5, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value)
                        ' A price row in Stock_D, tying customer SCode to this item, is added only
                        ' when the unit price in column 12 is not zero.
                        If Val(.Item(12, I).Value) <> 0 Then
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", @P0, @P1, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P2", SCode, .Item(2, I).Value, .Item(9, I).Value)
                        End If
                    Else
                        ' Same posting as above, but with the column layout used when
                        ' Users_Check(11) is false.
                        Call Add_Items_Balance11("نقاط البيع", SMoney.Text, SolM.Text, SumSol, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), SN, NumRec, SDate.Value, Pay)
                        CBalance = Math.Round(CBalance + SN, Users_Digits)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, I).Value) & "'," & " @P4, @P5, @P6, @P7, '" & DateW & "', '" & DateW1 & "', '" & Val(.Item(8, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & ", " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & SN & ", " & Change_To_String(CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(5, I).Value, .Item(6, I).Value)
                        If Val(.Item(12, I).Value) <> 0 Then
                            ' In this layout the Stock_D type comes from Stock_A.Type1 rather than
                            ' from a grid column.
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", @P0, @P1, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P2", SCode, .Item(2, I).Value, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString)
                        End If
                    End If

                    ' The Stock_A table is emptied after each row, so the next lookup's Rows(0)
                    ' holds only that item.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' PassGo is tested right after the balance call; it only warns, and the save
                    ' carries on.
                    If PassGo Then
                        MsgBox("The product qty " & .Item(2, I).Value & " - " & .Item(3, I).Value & " is negative", vbExclamation, STitle)
                    End If
                End If
            Next
        End With
        '-------------------------------------------------------------------
        j = 1
        With DG2
            For I = 0 To .RowCount - 1
                If .Item(2, I).Value <> "" Then
                    Call Read_To_DataSet_P("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, "" & .Item(2, I).Value)
                    ' An account code not found in ACC_A is stored with number 0 instead of
                    ' stopping the save.
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        .Item(11, I).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Else
                        .Item(11, I).Value = 0
                    End If
                    ' A line with text in column 5 gets NumRec as its NumDoc, so it is linked to
                    ' this invoice; an empty column 5 gives NumDoc 0.
                    If Trim(.Item(5, I).Value) = "" Then
                        .Item(9, I).Value = 0
                    End If
                    If Trim(.Item(5, I).Value) <> "" Then
                        .Item(9, I).Value = NumRec
                    End If
                    ' An empty currency, or one equal to the invoice currency, takes the invoice
                    ' rate and reference currency and writes RMoney back into column 8. Any other
                    ' currency uses the row's own rate from column 7. SumSol is reused here to
                    ' hold that rate.
                    If .Item(6, I).Value = "" Or .Item(6, I).Value = SMoney.Text Then
                        SumSol = SolM.Text : MoneyA = SMoney.Text : MoneyR = RMoney.Text : .Item(8, I).Value = MoneyR
                    Else
                        SumSol = .Item(7, I).Value : MoneyA = .Item(6, I).Value : MoneyR = .Item(8, I).Value
                    End If
                    ' When no reference currency is known yet, it is looked up in ACC_Y by the
                    ' line currency; if nothing is found, it stays empty.
                    If MoneyR = "" Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & MoneyA & "'", "ACC_Y", DS)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then MoneyR = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                    End If

                    ' Column 0 goes to Maden and column 1 to Daen, j numbers the lines, and column
                    ' 5 becomes SNumDoc.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumQ & ", " & j & ", '" & MoneyA & "', '" & MoneyR & "', " & SumSol & ", " & Val(.Item(11, I).Value) & ", @P0, @P1, " & Val(.Item(0, I).Value) & "," & " " & Val(.Item(1, I).Value) & ", @P2, " & Change_To_String(False) & ", 'Invoices', " & Val(.Item(10, I).Value) & ", @P3, " & Val(.Item(9, I).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'", .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(5, I).Value)
                    If Send Then
                        ' The check is run only for a posted save: a nonzero Maden is checked with
                        ' True, otherwise the Daen amount with False. A negative result only shows
                        ' a credit-limit warning.
                        If Val(.Item(0, I).Value) <> 0 Then '********************* Make_HR **************
                            If Make_HR(Val(.Item(0, I).Value), SumSol, MoneyA, True, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then '*************************** Make_HR
                                MsgBox("The account " & .Item(2, I).Value & " - " & .Item(3, I).Value & " exceeded credit limit", vbExclamation, STitle)
                            End If
                        Else
                            If Make_HR(Val(.Item(1, I).Value), SumSol, MoneyA, False, .Item(2, I).Value, NumQ, SDate.Value) < 0 Then '*************************** Make_HR
                                MsgBox("The account " & .Item(2, I).Value & " - " & .Item(3, I).Value & " exceeded credit limit", vbExclamation, STitle)
                            End If
                        End If
                    End If
                    j = j + 1
                    ' DS.Clear empties every table in the DataSet, so the ACC_A and ACC_Y lookups
                    ' start empty for the next line.
                    DS.Clear()
                End If
            Next
        End With
        '-------------------------------------------------------------------
        If Send Then
            ' DateW is reused from here on as the posting-status text written to SSend, with
            ' To_English giving SSendE.
            DateW = "مرحل"
        Else
            DateW = "غير مرحل"
        End If
        ' Shift 4 gives ACC_D code 7 and the output label, and every other payment type gives code
        ' 8 and the POS Cash label.
        If TPay.Text = "Shift 4" Then
            gStr = "[Code] = 7, [NoInv] = 'إخراج', [NoInvE] = 'Products Out', "
        Else
            gStr = "[Code] = 8, [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', "
        End If
        ' Maden, Daen and Betwen are the header totals of the voucher. NumRec here stores the
        ' typed invoice number as text, while NumInv stores the Stock_F row number.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = @P0, [NumInv] = " & NumRec & ", " & gStr & "[Maden] = " & Maden & ", [Daen] = " & Daen & ", [Betwen] = " & Betwen & ", [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', [SolM] = " & Val(SolM.Text) & "," & " [Note] = @P1, [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & "," & " [SSend] = '" & DateW & "', [SSendE] = '" & To_English(DateW) & "', [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ, NumInv.Text, Note.Text)

        '-------------------------------------------------------------------

        If TPay.Text = "Shift 4" Then
            gStr = "[CodeInv] = 2, [NoInv] = 'إخراج', [NoInvE] = 'Products Out', "
        Else
            gStr = "[CodeInv] = 8, [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', "
        End If

        ' A CPay of -1 is stored as 0.
        If CPay = -1 Then
            CPay = 0
        End If
        ' NumOrder stores the save time as hour:minute with no zero padding, for example 9:05 is
        ' written as "9:5". Stock_F.NumRec holds NumQ, and SolRet holds CBalance.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [Pay] = '" & Pay & "', [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = @P0," & " [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NumRec] = " & NumQ & ", " & gStr & "[Total] = " & Val(Total.Text) & "," & " [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & CBalance & "," & " [Payment] = " & Payment & ", [Discount] = " & Discount & ", [MVAT] = " & Val(MVAT.Text) & "," & " [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "'," & " [SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", [Code] = @P1, [Name] = @P2," & " [NCustomer] = " & NCustomer & ", [CCode] = @P3, [Customer] = @P4, [TSaleE] = '" & TSale.Text & "'," & " [TSale] = '" & To_Arabic(TSale.Text) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPayE] = '" & TPay.Text & "'," & " [TPay] = '" & To_Arabic(TPay.Text) & "', [Note] = @P5, [CPay] = " & CPay & ", [SalesMan] = @P6," & " [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & DateW & "'," & " [PayE] = '" & PayE & "', [SSendE] = '" & To_English(DateW) & "', [UserName] = '" & Users_UserName & "'," & " [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec, NumInv.Text, SCode, SName.Text, CCode, Customer.Text, Note.Text, SalesMan.Text)

        ' Only ACC_E lines whose NumDoc equals NumRec are updated with the customer and the
        ' invoice number, which are the lines that had text in column 5.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", [Code] = @P0, [Name] = @P1, [SNumDoc] = @P2", " Where [NumDoc] = " & NumRec, SCode, SName.Text, NumInv.Text)
        ' Ordering by Num visits those linked lines in the order they were written.
        Call Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        For I = 0 To DS.Tables("ACC_E").Rows.Count - 1
            ' Each linked ACC_E row's Number is used as the ACC_D key whose Audit flag is cleared.
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(I).Item("Number").ToString)
        Next
        DS.Clear()

        Majed()
        Cursor = Cursors.Default
        ' The title shows NumB, the document number read at the start of a new invoice.
        Me.Text = "Point of Sale Cash / " & Users_UserName & " - " & NumB
        Exit Sub
' Ok is set to False only here, so the caller has to set it before calling to tell a failed save
' from a successful one.
SS_Save_Err:
        Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub


End Class
