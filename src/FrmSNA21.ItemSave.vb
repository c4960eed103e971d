Partial Public Class FrmSNA21
    Inherits System.Windows.Forms.Form

#Region "Save"
    ''' <summary>
    ''' Saves the current sale. It first assigns header rows in Stock_F and ACC_D when they don't
    ''' exist yet, then moves the rows of OldDG into DG1. Each DG1 item is written to Stock_G, and
    ''' to Stock_D when it has a unit price. Each DG2 account line is written to ACC_E. Last, both
    ''' headers are updated from the form fields. The numbers NumRec, NumQ, NumB and ACC_D_NumB that
    ''' this method sets are shared with the rest of the form.
    ''' </summary>
    Private Sub SS_Save()
        ' Any runtime error jumps to SS_Save_Err. Every step after the failing line is skipped,
        ' including the header updates at the end.
        On Error GoTo SS_Save_Err

        ' The wait cursor is put back at both exits: the normal end and the error handler.
        Me.Cursor = Cursors.WaitCursor

        Dim PayState As String
        Dim AN_Exp, ACC_D_Exp As String
        Dim SolR As Double
        Dim DateD, DateA As String
        Dim S_N As Double

        ' The DG2 loop reassigns AN_Exp, ACC_D_Exp and SolR for each account row. DateA and DateD
        ' are set again for each item row.
        AN_Exp = "" : ACC_D_Exp = "" : DateD = "" : DateA = ""

        ' This is a single-line If, so every statement after the colons runs only when Send is
        ' False. An unposted sale is written to Stock_F with SolD, SolPay, Payment and the three
        ' payment fields at 0.
        If Send = False Then SolD = 0 : SolPay = 0 : Payment = 0 : PCash = 0 : PCredit = 0 : PDebit = 0

        ' Runs before anything is inserted and receives the current record numbers. For an invoice
        ' not yet saved, NumRec and NumQ are still 0 here, as the checks below expect.
        RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, 0)

        ' A NumRec of 0 means there is no Stock_F header yet. First NumB is read. The "وردية 4"
        ' pay type uses the 'إخراج' series keyed by NumInv, and the others use series "8". Then an
        ' empty Stock_F row is added.
        If NumRec = 0 Then
            If Send = False Then
                If TPay.Text = "وردية 4" Then
                    Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Read_NumB_Stock_F("8", NumB, "")
                    Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            Else
                If Send Then
                    If TPay.Text = "وردية 4" Then
                        Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                    Else
                        ' A posted sale reads its number through Read_Send_NumB_Stock_F and passes
                        ' NumInv.Text. The unposted branch passes an empty string instead.
                        Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                        Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                    End If
                End If
            End If

            ' The returned value becomes NumRec. It is the Number that the final Stock_F update
            ' targets, and the invoice key written into Stock_G, Stock_D and ACC_E.
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        ' The same applies to the ACC_D header. ACC_D_NumB comes from the 'إخراج' or 'نقاط البيع'
        ' series, and NumQ receives the new row's number, which the ACC_E inserts and the final
        ' ACC_D update use.
        If NumQ = 0 Then
            If TPay.Text = "وردية 4" Then
                Read_NumB_ACC_D("إخراج", ACC_D_NumB, ACC_D_Exp)
            Else
                Read_NumB_ACC_D("نقاط البيع", ACC_D_NumB, ACC_D_Exp)
            End If
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If

        Dim Price As Double
        Dim i, ii As Integer
        Price = 0

        ' NumP numbers this invoice's Stock_G lines from 1. A gathered item uses two numbers: one
        ' for its 'X' line and one for its own line.
        NumP = 1
        ' Rows.Insert(i) pushes the existing rows down, so the OldDG rows, columns 0 to 18, end up
        ' ahead of DG1's rows in their original order. For example, OldDG rows A and B with DG1
        ' row C give A, B, C.
        With OldDG
            For i = 0 To .RowCount - 1
                DG1.Rows.Insert(i)
                DG1.Item(0, i).Value = .Item(0, i).Value
                DG1.Item(1, i).Value = .Item(1, i).Value
                DG1.Item(2, i).Value = .Item(2, i).Value
                DG1.Item(3, i).Value = .Item(3, i).Value
                DG1.Item(4, i).Value = .Item(4, i).Value
                DG1.Item(5, i).Value = .Item(5, i).Value
                DG1.Item(6, i).Value = .Item(6, i).Value
                DG1.Item(7, i).Value = .Item(7, i).Value
                DG1.Item(8, i).Value = .Item(8, i).Value
                DG1.Item(9, i).Value = .Item(9, i).Value
                DG1.Item(10, i).Value = .Item(10, i).Value
                DG1.Item(11, i).Value = .Item(11, i).Value
                DG1.Item(12, i).Value = .Item(12, i).Value
                DG1.Item(13, i).Value = .Item(13, i).Value
                DG1.Item(14, i).Value = .Item(14, i).Value
                DG1.Item(15, i).Value = .Item(15, i).Value
                DG1.Item(16, i).Value = .Item(16, i).Value
                DG1.Item(17, i).Value = .Item(17, i).Value
                DG1.Item(18, i).Value = .Item(18, i).Value
            Next
        End With

        With OldDG
            For ii = 0 To .RowCount - 1
                ' The For bound is evaluated once when the loop starts, so row 0 is removed as
                ' many times as OldDG had rows, which empties it.
                .Rows.RemoveAt(0)
            Next
        End With

        CmdAddOrder.BackColor = Color.White

        ' These run after the merge, so they see the rows that were moved in from OldDG.
        SumNumbers(1, False)
        SumNumbers(2, True)

        With DG1
            For i = 0 To .RowCount - 1
                ' Rows with an empty code in column 2 are skipped. The code selects the Stock_A
                ' row into DS. Rows(0) is read without a count check, so a code that isn't found
                ' raises an error and goes to the handler.
                If .Item(2, i).Value <> "" Then
                    Read_To_DataSet_P("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, "" & .Item(2, i).Value)

                    DateA = Format(SDate.Value, S_Date)
                    DateD = Format(SDate.Value, S_Date)

                    If Val(Total.Text) <> 0 Then
                        ' The row's share of SolOther minus SolH, in proportion to its total in
                        ' column 13. For example, row total 40, Total 200, SolOther 10 and SolH 30
                        ' give 40 × (10 − 30) / 200 = −4, rounded to Users_Digits places. A zero
                        ' Total gives 0 and avoids dividing by zero.
                        SolR = Math.Round(Val(.Item(13, i).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        SolR = 0
                    End If

                    ' A row whose group in column 1 is "*" keeps the name it already has. Every
                    ' other row takes NameA from Stock_A.
                    If .Item(1, i).Value <> "*" Then
                        .Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    End If

                    ' Gather is read as text and converted to Boolean. When true, Add_Items_Gather
                    ' is called twice, first with False and then with True. Between the two calls
                    ' the code writes an extra Stock_G line with TypeE 'X' and advances NumP.
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then ' إذا مجمعة
                        If Users_Check(11) = True Then
                            Add_Items_Gather(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, "", "", "", Val(.Item(8, i).Value), False, S_N, True, SDate.Value, Pay)
                        Else
                            Add_Items_Gather11(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, "", "", Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), False, S_N, True, SDate.Value, Pay)
                        End If
                        ' S_N
                        If Val(.Item(8, i).Value) <> 0 And Users_Check(11) Then
                            ' S_N is divided by the row quantity to give the UPrice of the 'X'
                            ' line. The quantity is column 8 when Users_Check(11) is set and
                            ' column 9 otherwise. For example, S_N 90 and quantity 3 give 30. A
                            ' zero quantity gives 0.
                            S_N = Math.Round(S_N / Val(.Item(8, i).Value), Users_Digits)
                        ElseIf Val(.Item(9, i).Value) <> 0 And Users_Check(11) = False Then
                            S_N = Math.Round(S_N / Val(.Item(9, i).Value), Users_Digits)
                        Else
                            S_N = 0
                        End If

                        If Users_Check(11) Then
                            ' The 'X' line stores Qty, UPrice = S_N and Total = Qty × S_N, with
                            ' Discount, VAT, TVAT and SolRet at 0 and Gather True. For example, 3
                            ' × 30 gives 90.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & DateA & "', '" & DateD & "', @P9, 'X', 0, 0, " & Val(.Item(8, i).Value) & ", " & S_N & ", " & Math.Round(Val(.Item(8, i).Value) * S_N, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, i).Value, .Item(1, i).Value, .Item(2, i).Value, .Item(3, i).Value, .Item(5, i).Value, .Item(4, i).Value, .Item(15, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value)
                        Else
                            ' With Users_Check(11) off, the column layout shifts. Column 7 is
                            ' written to Serial as text, column 8 to Type, and column 9 is the
                            ' quantity.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, i).Value) & "'," & " @P4, @P5, @P6, @P7, '" & DateA & "', '" & DateD & "', '" & Val(.Item(8, i).Value) & "', 'X', 0, 0, " & Val(.Item(9, i).Value) & ", " & S_N & ", " & Math.Round(Val(.Item(9, i).Value) * S_N, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, i).Value, .Item(1, i).Value, .Item(2, i).Value, .Item(3, i).Value, .Item(4, i).Value, .Item(15, i).Value, .Item(5, i).Value, .Item(6, i).Value)
                        End If

                        If Users_Check(11) Then
                            Add_Items_Gather(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), True, S_N, True, SDate.Value, Pay)
                        Else
                            Add_Items_Gather11(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), True, S_N, True, SDate.Value, Pay)
                        End If
                        ' Because NumP advances here, the item's own Stock_G line below takes the
                        ' number after its 'X' line.
                        NumP = NumP + 1
                    End If

                    If Users_Check(11) Then
                        ' Whatever value S_N holds after this call is added to Price. Price is
                        ' rounded at each step and is written to Stock_F as SolRet.
                        Add_Items_Balance("نقاط البيع", SMoney.Text, SolM.Text, SolR, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), Val(.Item(12, i).Value), Val(.Item(13, i).Value), S_N, NumRec, SDate.Value, Pay)

                        Price = Math.Round(Price + S_N, Users_Digits)

                        ' Add Items To Stock_G
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & DateA & "', '" & DateD & "', @P9, '', " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & "," & " " & Val(.Item(8, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", " & Val(.Item(14, i).Value) & ", " & S_N & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, i).Value, .Item(1, i).Value, .Item(2, i).Value, .Item(3, i).Value, .Item(5, i).Value, .Item(4, i).Value, .Item(15, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value)

                        ' A Stock_D row is written only when the unit price in column 12 is
                        ' non-zero. It is keyed by NumRec and SCode, and its Type comes from
                        ' column 9.
                        If Val(.Item(12, i).Value) <> 0 Then
                            ' Add To Stock_D
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", @P0, @P1, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, i).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P2", SCode, .Item(2, i).Value, .Item(9, i).Value)
                        End If
                    Else
                        ' The Users_Check(11)-off branch follows the same steps with the shifted
                        ' columns. Its Stock_D Type comes from Stock_A's Type1 instead of from a
                        ' grid column.
                        Add_Items_Balance11("نقاط البيع", SMoney.Text, SolM.Text, SolR, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), Val(.Item(12, i).Value), Val(.Item(13, i).Value), S_N, NumRec, SDate.Value, Pay)

                        Price = Math.Round(Price + S_N, Users_Digits)

                        ' Add Items To Stock_G
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, i).Value) & "'," & " @P4, @P5, @P6, @P7, '" & DateA & "', '" & DateD & "', '" & Val(.Item(8, i).Value) & "', '', " & Val(.Item(10, i).Value) & ", " &
                        Val(.Item(11, i).Value) & ", " & Val(.Item(9, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", " & Val(.Item(14, i).Value) & ", " & S_N & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, i).Value, .Item(1, i).Value, .Item(2, i).Value, .Item(3, i).Value, .Item(4, i).Value, .Item(15, i).Value, .Item(5, i).Value, .Item(6, i).Value)

                        If Val(.Item(12, i).Value) <> 0 Then
                            ' Add To Stock_D
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", @P0, @P1, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, i).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P2", SCode, .Item(2, i).Value, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString)
                        End If
                    End If

                    ' The Stock_A table is emptied so that the next row's Rows(0) reads that row's
                    ' own item.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1

                    ' When PassGo is set, a warning is shown with the item's code and name.
                    If PassGo Then MsgBox("كمية المادة " & .Item(2, i).Value & " - " & .Item(3, i).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With

        ' j numbers the ACC_E lines of voucher NumQ from 1, and advances only for rows that are
        ' written.
        j = 1

        With DG2
            For ii = 0 To .RowCount - 1
                If .Item(2, ii).Value <> "" Then
                    ' Column 11 gets the account's Number, or 0 when the code isn't in ACC_A.
                    Read_To_DataSet_P("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, "" & .Item(2, ii).Value)

                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        .Item(11, ii).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Else
                        .Item(11, ii).Value = 0
                    End If

                    ' Column 9 becomes the NumDoc written to ACC_E. It is NumRec when column 5
                    ' holds text and 0 when column 5 is blank.
                    If Trim(.Item(5, ii).Value) = "" Then .Item(9, ii).Value = 0
                    If Trim(.Item(5, ii).Value) <> "" Then .Item(9, ii).Value = NumRec

                    ' Add NumB , NumB_A To ACC_E
                    If .Item(6, ii).Value = "" Or .Item(6, ii).Value = SMoney.Text Then
                        ' When a row's currency is empty or matches the invoice currency, the
                        ' invoice rate SolM, currency and RMoney are used, and RMoney is written
                        ' back into column 8. Otherwise the row's own currency (column 6), rate
                        ' (column 7) and RMoney (column 8) are used.
                        SolR = SolM.Text : AN_Exp = SMoney.Text
                        ACC_D_Exp = RMoney.Text
                        .Item(8, ii).Value = ACC_D_Exp

                    Else
                        SolR = .Item(7, ii).Value : AN_Exp = .Item(6, ii).Value : ACC_D_Exp = .Item(8, ii).Value
                    End If

                    ' If RMoney is still empty, it is taken from the ACC_Y row for that currency
                    ' when one exists.
                    If ACC_D_Exp = "" Then
                        Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & AN_Exp & "'", "ACC_Y", DS)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then ACC_D_Exp = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                    End If

                    ' Maden comes from column 0, Daen from column 1, NumInv from column 10 and
                    ' NumDoc from column 9. The customer fields are written empty here; the ACC_E
                    ' update after the loop fills NumCode, Code, Name and SNumDoc.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumQ & ", " & j & ", '" & AN_Exp & "', '" & ACC_D_Exp & "', " & SolR & ", " & Val(.Item(11, ii).Value) & ", @P0, @P1, " & Val(.Item(0, ii).Value) & ", " & Val(.Item(1, ii).Value) & ", @P2, " &
                    Change_To_String(False) & ", 'فواتير مواد', " & Val(.Item(10, ii).Value) & ", @P3, " & Val(.Item(9, ii).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'", .Item(2, ii).Value, .Item(3, ii).Value, .Item(4, ii).Value, .Item(5, ii).Value)

                    ' Posted sales only. Make_HR receives the Maden amount when it is non-zero,
                    ' with True, and otherwise the Daen amount, with False. For example, Maden 0
                    ' and Daen 50 give Make_HR(50, ..., False, ...). A negative result shows a
                    ' warning naming the account.
                    If Send = True Then
                        ' HR
                        If Val(.Item(0, ii).Value) <> 0 Then
                            If Make_HR(Val(.Item(0, ii).Value), SolR, AN_Exp, True, .Item(2, ii).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(2, ii).Value & " - " & .Item(3, ii).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        Else
                            If Make_HR(Val(.Item(1, ii).Value), SolR, AN_Exp, False, .Item(2, ii).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("تجاوز الحساب " & .Item(2, ii).Value & " - " & .Item(3, ii).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        End If
                    End If
                    j = j + 1

                    ' DS.Clear empties every table in DS, including ACC_A and ACC_Y, before the
                    ' next row.
                    DS.Clear()
                End If
            Next
        End With

        ' PayState is also stored in English through To_English.
        If Send Then
            PayState = "مرحل"
        Else
            PayState = "غير مرحل"
        End If

        ' The ACC_D header gets Code 7 with 'إخراج'/'Products Out' for "وردية 4" and Code 8 with
        ' 'نقاط البيع'/'POS Cash' otherwise.
        If TPay.Text = "وردية 4" Then
            gStr = "[Code] = 7, [NoInv] = 'إخراج', [NoInvE] = 'Products Out', "
        Else
            gStr = "[Code] = 8, [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', "
        End If

        ' Maden, Daen and Betwen come from form-level fields and are not computed in this method.
        ' Audit is reset to False.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = @P0, [NumInv] = " & NumRec & ", " & gStr & "[Maden] = " & Maden & ", [Daen] = " & Daen & ", [Betwen] = " & Betwen & ", [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', [SolM] = " & Val(SolM.Text) & ", [Note] = @P1, [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & PayState & "', [SSendE] = '" & To_English(PayState) & "', [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ, NumInv.Text, Note.Text)
        ' Stock_F uses CodeInv 2 for "وردية 4", which differs from the 7 written to ACC_D.
        If TPay.Text = "وردية 4" Then
            gStr = "[CodeInv] = 2, [NoInv] = 'إخراج', [NoInvE] = 'Products Out', "
        Else
            gStr = "[CodeInv] = 8, [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', "
        End If

        ' A CPay of −1 is stored as 0.
        If CPay = -1 Then CPay = 0
        ' NumOrder is the current hour and minute without zero padding, so 9:05 is stored as
        ' "9:5". [NumRec] holds NumQ, linking the header to its ACC_D voucher. SolRet holds the
        ' accumulated Price.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [Pay] = '" & Pay & "', [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = @P0, [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NumRec] = " & NumQ & ", " & gStr & "[Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & Price & ", [Payment] = " & Payment & ", [Discount] = " & Discount & ", [MVAT] = " & Val(MVAT.Text) & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', [SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", [Code] = @P1, [Name] = @P2, [NCustomer] = " & NCustomer & ", [CCode] = @P3, [Customer] = @P4, [TSale] = '" & TSale.Text & "', [TSaleE] = '" & To_English(TSale.Text) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPay] = '" & TPay.Text & "', [TPayE] = '" & To_English(TPay.Text) & "', [Note] = @P5, [CPay] = " & CPay & ", [SalesMan] = @P6, [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & PayState & "', [PayE] = '" & PayE & "', [SSendE] = '" & To_English(PayState) & "', [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec, NumInv.Text, SCode, SName.Text, CCode, Customer.Text, Note.Text, SalesMan.Text)

        ' The customer fields are copied onto every ACC_E row whose NumDoc equals NumRec. These
        ' include the lines above that had text in column 5.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", [Code] = @P0, [Name] = @P1, [SNumDoc] = @P2", " Where [NumDoc] = " & NumRec, SCode, SName.Text, NumInv.Text)

        ' For each ACC_E row with this NumDoc, taken in Num order, the ACC_D row whose Number
        ' equals that ACC_E Number has its Audit set to False.
        Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)

        For i = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(i).Item("Number").ToString)
        Next

        DS.Clear()

        Majed()

        Me.Cursor = Cursors.Default

        ' The title shows the user name and the document number NumB.
        Me.Text = "فاتورة نقاط البيع / " & Users_UserName & " - " & NumB
        ' Exit Sub keeps the normal path from running into the error handler.
        Exit Sub
SS_Save_Err:
        Me.Cursor = Cursors.Default
        ' Ok is set to False only here. This method never sets it to True.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
#End Region

End Class
