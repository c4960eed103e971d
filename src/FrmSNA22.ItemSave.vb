Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class FrmSNA22
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the current point-of-sale invoice in a fixed order. It first clears the earlier items
    ''' and balances for NumRec and NumQ, then creates the stock and journal headers if they are
    ''' new. Next it moves pending order rows into DG1 and writes each item to Stock_G, and each DG2
    ''' line to ACC_E. Last, it fills the Stock_F and ACC_D headers created or kept above. Any error
    ''' jumps to SS_Save_Err, which sets Ok to False for the caller.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Me.Cursor = Cursors.WaitCursor
        Dim M_Date As String, M_Date1 As String
        Dim RM As String = "", SSend As String = ""
        M_Date = "" : M_Date1 = ""
        ' An unsent save stores no payment, so the payment totals set earlier by S_Save are zeroed
        ' before the headers are written at the end.
        If Send = False Then
            SolD = 0 : SolPay = 0 : Payment = 0
            PCash = 0 : PCredit = 0 : PDebit = 0
        End If
        ' Runs before anything is written, using the record numbers still held from an earlier
        ' save of this invoice, or zero for a new one.
        RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, 0)
        ' NumRec 0 means no Stock_F header exists yet. A number is read, and an empty record is
        ' added whose number becomes NumRec; the Data_UpDate near the end fills it in.
        If NumRec = 0 Then

            If Send = False Then
                ' The "وردية 4" shift draws from the "إخراج" series using the typed NumInv. Every
                ' other shift uses series "8" and also refreshes the pay time.
                If TPay.Text = "وردية 4" Then
                    Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Read_NumB_Stock_F("8", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            Else
                If Send = True Then
                    If TPay.Text = "وردية 4" Then
                        Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                    Else
                        ' Sent sales read their number through the Send variant, passing the typed
                        ' invoice number.
                        Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                        Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                    End If
                End If
            End If
            ' NumRec is the key that every Stock_G and Stock_D row below, and the final Stock_F
            ' update, refer to.
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        ' Same pattern for the journal header: NumQ 0 adds an empty ACC_D record, which is filled
        ' near the end with Where [Number] = NumQ.
        If NumQ = 0 Then
            If TPay.Text = "وردية 4" Then
                Read_NumB_ACC_D("إخراج", ACC_D_NumB, M_Date1)
            Else
                Read_NumB_ACC_D("نقاط البيع", ACC_D_NumB, M_Date1)
            End If
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If
        Dim i As Integer
        Dim M As Double
        Dim A As Double = 0
        Dim SolRet As Double = 0
        ' NumP numbers the Stock_G lines of this invoice from 1. A gathered item uses two numbers:
        ' one for its header row and one for its own row.
        NumP = 1
        With OldDG
            For i = 0 To .RowCount - 1
                ' Inserting at index i puts the pending rows ahead of DG1's existing rows in their
                ' original order. OldDG rows a and b land at positions 0 and 1.
                DG1.Rows.Insert(i)
                DG1(0, i).Value = .Item(0, i).Value
                DG1(1, i).Value = .Item(1, i).Value
                DG1(2, i).Value = .Item(2, i).Value
                DG1(3, i).Value = .Item(3, i).Value
                DG1(4, i).Value = .Item(4, i).Value
                DG1(5, i).Value = .Item(5, i).Value
                DG1(6, i).Value = .Item(6, i).Value
                DG1(7, i).Value = .Item(7, i).Value
                DG1(8, i).Value = .Item(8, i).Value
                DG1(9, i).Value = .Item(9, i).Value
                DG1(10, i).Value = .Item(10, i).Value
                DG1(11, i).Value = .Item(11, i).Value
                DG1(12, i).Value = .Item(12, i).Value
                DG1(13, i).Value = .Item(13, i).Value
                DG1(14, i).Value = .Item(14, i).Value
                DG1(15, i).Value = .Item(15, i).Value
                DG1(16, i).Value = .Item(16, i).Value
                DG1(17, i).Value = .Item(17, i).Value
                DG1(18, i).Value = .Item(18, i).Value
            Next

            ' The For bound is fixed when the loop starts, so removing row 0 RowCount times
            ' empties OldDG even though RowCount shrinks.
            For i = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With
        ' Totals are recomputed after the merge, because the share M below divides by Total.
        Call SumNumbers(1, False)
        Call SumNumbers(2, True)
        With DG1
            For i = 0 To .RowCount - 1
                ' Rows with an empty code in column 2 are skipped and get no line number.
                If .Item(2, i).Value <> "" Then
                    ' Rows(0) of this lookup is used throughout the row. A code missing from
                    ' Stock_A raises an error, which sends the whole save to SS_Save_Err with Ok
                    ' False.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, i).Value & "", "'", "''") & "'", "Stock_A", DS)
                    M_Date = Format(SDate.Value, S_Date)
                    M_Date1 = Format(SDate.Value, S_Date)
                    ' M is this line's share of SolOther minus SolH, in proportion to its column
                    ' 13 total. A line of 40 in a total of 200, with SolOther 10 and SolH 0, gets
                    ' 2. A zero total gives 0 instead of dividing by zero.
                    If Val(Total.Text) <> 0 Then
                        M = Math.Round((Val(.Item(13, i).Value) * (Val(SolOther.Text) - Val(SolH.Text))) / Val(Total.Text), Users_Digits)
                    Else
                        M = 0
                    End If
                    ' A "*" in column 1 keeps the typed name. Otherwise the master name replaces
                    ' it.
                    If .Item(1, i).Value <> "*" Then .Item(3, i).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    ' Gathered items get a header row in Stock_G plus a second gather call before
                    ' the item's own row is written.
                    If CBool(DS.Tables("Stock_A").Rows(0)("Gather").ToString) Then
                        ' Users_Check(11) selects the grid layout: quantity in column 8 when True,
                        ' column 9 when False, as in Sum_Qty.
                        If Users_Check(11) = True Then
                            Add_Items_Gather(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString), DG1.Item(0, i).Value, "", "", "", Val(DG1.Item(8, i).Value), False, A, True, SDate.Value, Pay)
                        Else
                            Add_Items_Gather11(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString), DG1.Item(0, i).Value, "", "", Val(DG1.Item(7, i).Value), Val(DG1.Item(8, i).Value), Val(DG1.Item(9, i).Value), False, A, True, SDate.Value, Pay)
                        End If
                        ' A is turned into a unit value by dividing by the quantity. A of 30 with
                        ' quantity 3 gives 10, and a zero quantity gives 0.
                        If Val(DG1.Item(8, i).Value) <> 0 And Users_Check(11) = True Then
                            A = Math.Round(A / Val(DG1.Item(8, i).Value), Users_Digits)
                        ElseIf Val(DG1.Item(9, i).Value) <> 0 And Users_Check(11) = False Then
                            A = Math.Round(A / Val(DG1.Item(9, i).Value), Users_Digits)
                        Else
                            A = 0
                        End If
                        If Users_Check(11) = True Then
                            ' Header row for the gathered item: TypeE 'X', no discount or VAT,
                            ' UPrice A, Total quantity times A, and Gather True.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", CStr(NumRec) & ", " & CStr(NumP) & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & CStr(DS.Tables("Stock_A").Rows(0)("Number").ToString) & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(15, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "'" & ", '" & Sql_Text(.Item(7, i).Value) & "', '" & M_Date & "', '" & M_Date1 & "', '" & Sql_Text(.Item(9, i).Value) & "', 'X', 0, 0, " & CStr(Val(.Item(8, i).Value)) & ", " & CStr(A) & ", " & CStr(Math.Round(Val(.Item(8, i).Value) * A, Users_Digits)) & ", 0, 0, " & Change_To_String(True))
                        Else
                            ' In this layout, column 7 is stored as Serial, column 8 as Type, and
                            ' column 9 as the quantity.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", CStr(NumRec) & ", " & CStr(NumP) & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & CStr(DS.Tables("Stock_A").Rows(0)("Number").ToString) & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & CStr(Val(DG1.Item(7, i).Value)) & "'," & " '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(15, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "', '" & M_Date & "', '" & M_Date1 & "', '" & CStr(Val(DG1.Item(8, i).Value)) & "', 'X', 0, 0, " & CStr(Val(.Item(9, i).Value)) & ", " & CStr(A) & ", " & CStr(Math.Round(Val(.Item(9, i).Value) * A, Users_Digits)) & ", 0, 0, " & Change_To_String(True))
                        End If
                        If Users_Check(11) = True Then
                            Add_Items_Gather(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString), DG1.Item(0, i).Value, DG1.Item(6, i).Value, DG1.Item(7, i).Value, DG1.Item(9, i).Value, Val(DG1.Item(8, i).Value), True, A, True, SDate.Value, Pay)
                        Else
                            Add_Items_Gather11(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, CInt(DS.Tables("Stock_A").Rows(0)("Number").ToString), DG1.Item(0, i).Value, DG1.Item(5, i).Value, DG1.Item(6, i).Value, Val(DG1.Item(7, i).Value), Val(DG1.Item(8, i).Value), Val(DG1.Item(9, i).Value), True, A, True, SDate.Value, Pay)
                        End If
                        ' The header row took NumP, so the item row written next gets the
                        ' following number.
                        NumP = NumP + 1
                    End If
                    If Users_Check(11) = True Then
                        Add_Items_Balance("نقاط البيع", SMoney.Text, CDbl(SolM.Text), M, Send, DG1.Item(2, i).Value, DG1.Item(0, i).Value, DG1.Item(6, i).Value, DG1.Item(7, i).Value, DG1.Item(9, i).Value, Val(DG1.Item(8, i).Value), Val(DG1.Item(12, i).Value), Val(DG1.Item(13, i).Value), A, NumRec, SDate.Value, Pay)
                        ' SolRet sums A over the saved rows and is stored on the Stock_F header.
                        SolRet = Math.Round(SolRet + A, Users_Digits)
                        ' Item row: discount from column 10, VAT from column 11, unit price from
                        ' column 12, total from column 13, TVAT from column 14, and Gather copied
                        ' from the master.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", CStr(NumRec) & ", " & CStr(NumP) & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & CStr(DS.Tables("Stock_A").Rows(0)("Number").ToString) & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(15, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "'" & ", '" & Sql_Text(.Item(7, i).Value) & "', '" & M_Date & "', '" & M_Date1 & "', '" & Sql_Text(.Item(9, i).Value) & "', '', " & CStr(Val(.Item(10, i).Value)) & ", " & CStr(Val(.Item(11, i).Value)) & "," & " " & Val(.Item(8, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", " & Val(.Item(14, i).Value) & ", " & CStr(A) & ", " & CStr(Change_To_String(CBool(DS.Tables("Stock_A").Rows(0)("Gather").ToString))))
                        ' A Stock_D row links the account SCode, the item and its price. It is
                        ' written only when the price in column 12 is non-zero.
                        If Val(.Item(12, i).Value) <> 0 Then Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", CStr(NumRec) & ", '" & Sql_Text(SCode) & "', '" & Sql_Text(.Item(2, i).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & CStr(Val(.Item(12, i).Value)) & ", '" & Sql_Text(SMoney.Text) & "', " & CStr(Val(SolM.Text)) & ", '" & Sql_Text(.Item(9, i).Value) & "'")
                    Else
                        Add_Items_Balance11("نقاط البيع", SMoney.Text, CDbl(SolM.Text), M, Send, DG1.Item(2, i).Value, DG1.Item(0, i).Value, DG1.Item(5, i).Value, DG1.Item(6, i).Value, Val(DG1.Item(7, i).Value), Val(DG1.Item(8, i).Value), Val(DG1.Item(9, i).Value), Val(.Item(12, i).Value), Val(.Item(13, i).Value), A, NumRec, SDate.Value, Pay)
                        SolRet = Math.Round(SolRet + A, Users_Digits)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", CStr(NumRec) & ", " & CStr(NumP) & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & CStr(DS.Tables("Stock_A").Rows(0)("Number").ToString) & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & CStr(Val(DG1.Item(7, i).Value)) & "'," & " '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(15, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "', '" & M_Date & "', '" & M_Date1 & "', '" & CStr(Val(DG1.Item(8, i).Value)) & "', '', " & CStr(Val(.Item(10, i).Value)) & ", " & CStr(Val(.Item(11, i).Value)) & ", " & CStr(Val(.Item(9, i).Value)) & ", " & CStr(Val(.Item(12, i).Value)) & ", " & CStr(Val(.Item(13, i).Value)) & ", " & CStr(Val(.Item(14, i).Value)) & ", " & CStr(A) & ", " & CStr(Change_To_String(CBool(DS.Tables("Stock_A").Rows(0)("Gather").ToString))))
                        ' Unlike the other layout, Type here comes from the master's Type1 rather
                        ' than from a grid column.
                        If Val(.Item(12, i).Value) <> 0 Then Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", CStr(NumRec) & ", '" & Sql_Text(SCode) & "', '" & Sql_Text(.Item(2, i).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & CStr(Val(.Item(12, i).Value)) & ", '" & Sql_Text(SMoney.Text) & "', " & CStr(Val(SolM.Text)) & ", '" & Sql_Text(DS.Tables("Stock_A").Rows(0)("Type1").ToString) & "'")
                    End If
                    ' Clearing Stock_A makes sure the next row's Rows(0) comes from its own
                    ' lookup.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                    ' PassGo is checked after each row's stock calls, and a warning about negative
                    ' quantity is shown for that item.
                    If PassGo = True Then
                        MsgBox("كمية المادة " & .Item(2, i).Value & " - " & .Item(3, i).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                    End If
                End If
            Next
        End With
        ' J numbers the ACC_E lines of the journal from 1.
        J = 1
        With DG2
            For i = 0 To .RowCount - 1
                If .Item(2, i).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(.Item(2, i).Value & "", "'", "''") & "'", "ACC_A", DS)
                    ' Column 11 takes the account number, or 0 when the code is not in ACC_A.
                    If DS.Tables("ACC_A").Rows.Count > 0 Then .Item(11, i).Value = CStr(DS.Tables("ACC_A").Rows(0)("Number").ToString) Else .Item(11, i).Value = 0
                    ' Column 9 becomes NumDoc. It links to this invoice only when column 5 has a
                    ' document text, and the update near the end relies on that link.
                    If Trim(.Item(5, i).Value) = "" Then .Item(9, i).Value = 0
                    If Trim(.Item(5, i).Value) <> "" Then .Item(9, i).Value = NumRec
                    ' An empty currency, or the invoice's own currency, uses the invoice rate and
                    ' reference currency. Any other line keeps its own currency from column 6,
                    ' rate from column 7, and reference currency from column 8.
                    If .Item(6, i).Value = "" Or .Item(6, i).Value = CStr(SMoney.Text) Then
                        M = CDbl(SolM.Text)
                        RM = SMoney.Text
                        SSend = RMoney.Text
                        .Item(8, i).Value = SSend
                    Else
                        M = CDbl(.Item(7, i).Value)
                        RM = CStr(.Item(6, i).Value)
                        SSend = CStr(.Item(8, i).Value)
                    End If
                    ' A missing reference currency is looked up in ACC_Y by currency name and
                    ' stays empty if none is found.
                    If SSend = "" Then
                        Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & Replace(RM, "'", "''") & "'", "ACC_Y", DS)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then SSend = DS.Tables("ACC_Y").Rows(0)("RMoney").ToString
                    End If
                    ' Column 0 is stored as Maden and column 1 as Daen. SNumInv is fixed, and the
                    ' customer fields are left blank for the update near the end to fill.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", CStr(NumQ) & ", " & CStr(J) & ", '" & Sql_Text(RM) & "', '" & Sql_Text(SSend) & "', " & CStr(M) & ", " & CStr(Val(.Item(11, i).Value)) & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', " & CStr(Val(.Item(0, i).Value)) & ", " & CStr(Val(.Item(1, i).Value)) & ", '" & Sql_Text(.Item(4, i).Value) & "', " & Change_To_String(False) & ", 'فواتير مواد', " & CStr(Val(.Item(10, i).Value)) & ", '" & Sql_Text(.Item(5, i).Value) & "', " & CStr(Val(.Item(9, i).Value)) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'")
                    ' Only sent sales post to Make_HR. A non-zero debit posts with True, otherwise
                    ' the credit posts with False. A negative result warns that the account
                    ' exceeded its allocation.
                    If Send = True Then
                        If Val(.Item(0, i).Value) <> 0 Then
                            If Make_HR(Val(.Item(0, i).Value), M, RM, True, .Item(2, i).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(2, i).Value & " - " & .Item(3, i).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        Else
                            If Make_HR(Val(.Item(1, i).Value), M, RM, False, .Item(2, i).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(2, i).Value & " - " & .Item(3, i).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        End If
                    End If
                    J = J + 1
                    ' Clears every table in DS, so the next line's lookups start empty.
                    DS.Clear()
                End If
            Next
        End With
        ' SSend is reused here as the posting status text for both headers.
        If Send = True Then
            SSend = "مرحل"
        Else
            SSend = "غير مرحل"
        End If
        If TPay.Text = "وردية 4" Then
            gStr = "[Code] = 7, [NoInv] = 'إخراج', [NoInvE] = 'Products Out', "
        Else
            gStr = "[Code] = 8, [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', "
        End If
        ' Cross-links the journal header to the stock header: NumInv holds NumRec and NumRec holds
        ' the typed invoice number. Audit is reset to False.
        Data_UpDate("ACC_D", "[NumB] = " & CStr(ACC_D_NumB) & ", [Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumRec] = '" & Replace(NumInv.Text, "'", "''") & "', [NumInv] = " & CStr(NumRec) & ", " & gStr & "[Maden] = " & CStr(Maden) & ", [Daen] = " & CStr(Daen) & ", " & "[Betwen] = " & CStr(Betwen) & "," & " [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', [SolM] = " & CStr(Val(SolM.Text)) & ", " & "[Note] = '" & Replace(Note.Text, "'", "''") & "', [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & CStr(SSend) & "', " & "[SSendE] = '" & CStr(To_English(SSend)) & "', [UserName] = '" & CStr(Users_UserName) & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & CStr(NumQ))
        If TPay.Text = "وردية 4" Then
            gStr = "[CodeInv] = 2, [NoInv] = 'إخراج', [NoInvE] = 'Products Out', "
        Else
            gStr = "[CodeInv] = 8, [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', "
        End If
        ' A CPay of -1 is stored as 0. Majed still sees the in-memory -1 and uses it to block
        ' editing.
        If CPay = -1 Then CPay = 0
        ' NumOrder stores the save time unpadded, so 9:05 is written as "9:5". The NumRec field
        ' links this header to journal NumQ.
        Data_UpDate("Stock_F", "[NumB] = " & CStr(NumB) & ", [Pay] = '" & CStr(Pay) & "', [Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumInv] = '" & Replace(NumInv.Text, "'", "''") & "', " & "[NumOrder] = '" & CStr(Now.Hour) & ":" & CStr(Now.Minute) & "', " & "[NumRec] = " & CStr(NumQ) & ", " & gStr & "[Total] = " & CStr(Val(Total.Text)) & ", [SolNet] = " & CStr(Val(SolNet.Text)) & ", [SolH] = " & CStr(Val(SolH.Text)) & "," & " [SolD] = " & CStr(SolD) & ", [SolPay] = " & CStr(SolPay) & ", [SolRet] = " & CStr(SolRet) & "," & " [Payment] = " & CStr(Payment) & "," & " [Discount] = " & CStr(Discount) & ", [MVAT] = " & CStr(Val(MVAT.Text)) & ", [SolOther] = " & CStr(Val(SolOther.Text)) & ", [Money] = '" & SMoney.Text & "'," & " [RMoney] = '" & RMoney.Text & "', [SolM] = " & CStr(Val(SolM.Text)) & ", [NumCode] = " & CStr(NumCode) & ", [Code] = '" & CStr(SCode) & "', " & "[Name] = '" & Replace(SName.Text, "'", "''") & "', [NCustomer] = " & CStr(NCustomer) & ", [CCode] = '" & CCode & "', " & "[Customer] = '" & Replace(Customer.Text, "'", "''") & "', " & "[TSale] = '" & TSale.Text & "', " & "[TSaleE] = '" & To_English(TSale.Text) & "', [PayTime] = " & CStr(Val(PayTime.Text)) & ", " & "[TPay] = '" & TPay.Text & "', [TPayE] = '" & To_English(TPay.Text) & "', [Note] = '" & Replace(Note.Text, "'", "''") & "', [CPay] = " & CStr(CPay) & ", " & "[SalesMan] = '" & Replace(SalesMan.Text, "'", "''") & "', [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & "," & " [SSend] = '" & SSend & "', [PayE] = '" & CStr(PayE) & "', [SSendE] = '" & To_English(SSend) & "', [UserName] = '" & CStr(Users_UserName) & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & CStr(NumRec))
        ' Only ACC_E lines whose NumDoc was set to NumRec, that is lines with column 5 filled, get
        ' the sale account and invoice number.
        Data_UpDate("ACC_E", "[NumCode] = " & CStr(NumCode) & ", [Code] = '" & CStr(SCode) & "', " & "[Name] = '" & Replace(SName.Text, "'", "''") & "', " & "[SNumDoc] = '" & Replace(NumInv.Text, "'", "''") & "'", " Where [NumDoc] = " & CStr(NumRec))
        Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & CStr(NumRec) & " Order By [Num]", "ACC_E", DS)
        ' Each ACC_D record whose Number matches a linked ACC_E row's Number has its Audit reset
        ' to False.
        For i = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(i)("Number").ToString)
        Next
        DS.Clear()
        ' Re-evaluates which buttons stay enabled now that NumRec and Send may have changed.
        Majed()
        Me.Cursor = Cursors.Default
        Text = "فاتورة نقاط البيع / " & CStr(Users_UserName) & " - " & CStr(NumB)
        Exit Sub
' The cursor is restored and Ok is set False. S_Save and Save read Ok to decide whether the sale
' was stored.
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Turns Nothing into an empty string and doubles single quotes, so grid values can be placed
    ''' inside SQL string literals.
    ''' </summary>
    Private Function Sql_Text(ByVal Value As Object) As String
        Return Convert.ToString(Value).Replace("'", "''")
    End Function
End Class
