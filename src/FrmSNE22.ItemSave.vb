Imports System.Math
Imports System.Data.SqlClient
Imports CrystalDecisions.CrystalReports.Engine
Imports Microsoft
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports MySqlBackup

Partial Public Class FrmSNE22
    Inherits Form

    Private Sub SS_Save()
        On Error GoTo SS_Save_Err

        Me.Cursor = Cursors.WaitCursor
        Dim RAS, RAS_R As String
        Dim iSolM As String = ""
        Dim iMoney As String = ""
        RAS = ""
        RAS_R = ""
        ' Payment-related fields are reset to zero only for a document that is not yet sent. When
        ' Send is True, their current values are kept and written into the Stock_F header at the
        ' end.
        If Not Send = True Then
            SolD = 0 ' تم اضافة هذا السطر بتاريخ 11-01-2018 لان احيانا يكون هذا المتغير يذهب سالب

            SolPay = 0 : Payment = 0
            PCash = 0 : PCredit = 0 : PDebit = 0
        End If

        ' This runs before NumRec and NumQ may be replaced below, so it receives the stock and
        ' journal numbers the document already had. For a document not yet stored, both are 0.
        RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, 0)

        Dim xPrice As Double
        Dim ras_all As Double
        Dim i, k, k2, k3 As Integer

        Dim ras2 As Double
        ' NumRec = 0 means no Stock_F row exists yet. A voucher number NumB is read from the
        ' series matching the document: "Shift 4" uses the output series keyed by NumInv.Text.
        ' Other types use series "8", and a sent document also passes the invoice number. PayTime
        ' is read for non-"Shift 4" documents.
        If NumRec = 0 Then
            If Not Send = True Then
                If TPay.Text = "Shift 4" Then
                    Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                Else
                    Call Read_NumB_Stock_F("8", NumB, "")
                    Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                End If
            Else
                If Send = True Then
                    If TPay.Text = "Shift 4" Then
                        Call Read_NumB_Stock_F("إخراج", NumB, NumInv.Text)
                    Else
                        Call Read_Send_NumB_Stock_F("8", NumB, NumInv.Text)
                        Call Read_PayTime_Stock_F("نقاط البيع", SDate.Value, TPay.Text, PayTime.Text)
                    End If
                End If
            End If
            ' Add_Rec_Empty returns the Number of a placeholder Stock_F row. The Stock_F update
            ' near the end fills it through "Where [Number] = NumRec".
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If

        ' This does the same for the journal header: a placeholder ACC_D row is created here, and
        ' the ACC_D update near the end fills it using NumQ.
        If NumQ = 0 Then
            If TPay.Text = "Shift 4" Then
                Call Read_NumB_ACC_D("إخراج", ACC_D_NumB, RAS_R)
            Else
                Call Read_NumB_ACC_D("نقاط البيع", ACC_D_NumB, RAS_R)
            End If
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If

        xPrice = 0
        ' NumP gives each Stock_G line its Num within the document, starting at 1. A gather
        ' product takes two consecutive numbers: one for its 'X' row and one for its own line.
        NumP = 1

        ' Each pending row's 19 cells (columns 0 to 18) are copied into DG1 at the same index.
        ' Because Insert(i) is used, the pending rows land at the top of DG1, ahead of rows
        ' already there.
        With OldDG
            For i = 0 To .RowCount - 1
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
            ' In VB the For upper bound is evaluated once. With 3 rows the loop runs 3 times, and
            ' each RemoveAt(0) takes the new first row, so OldDG ends empty.
            For k = 0 To .RowCount - 1
                .Rows.RemoveAt(0)
            Next
            CmdAddOrder.BackColor = Color.White
        End With

        ' These calls run after the merge and before Total, SolOther and SolH are read in the loop
        ' below.
        Call SumNumbers(1, False)
        Call SumNumbers(2, True)

        With DG1
            For k = 0 To .RowCount - 1
                ' Rows with an empty code in column 2 write nothing and do not advance NumP.
                If Not .Item(2, k).Value = "" Then
                    Call Read_To_DataSet_P("SELECT * FROM [Stock_A] Where [Code] = @P0", "Stock_A", DS, "" & .Item(2, k).Value)
                    RAS = Format(SDate.Value, S_Date)
                    RAS_R = Format(SDate.Value, S_Date)
                    If Not Val(Total.Text) = 0 Then
                        ' ras2 spreads (SolOther − SolH) over the rows by each row's share of
                        ' Total, using column 13 as the row total. For example, row total 50,
                        ' Total 200, SolOther 30 and SolH 10 give 50 × 20 / 200 = 5. A zero Total
                        ' gives 0 instead of dividing by zero.
                        ras2 = Val(.Item(13, k).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text)
                        ras2 = Round(ras2, Users_Digits)
                    Else
                        ras2 = 0
                    End If
                    ' Rows marked "*" in column 1 keep the name typed in the grid. All other rows
                    ' take NameA from the product record.
                    If Not .Item(1, k).Value = "*" Then
                        .Item(3, k).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    End If
                    ' The Gather text is converted implicitly to Boolean, so "True" sends the row
                    ' through the component steps.
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then
                        If Users_Check(11) Then 'Mgather
                            ' The first call passes False. ras_all, as it stands after this call,
                            ' is treated as the cost of the whole quantity.
                            Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, CStr(.Item(0, k).Value), "", "", "", Val(.Item(8, k).Value), False, ras_all, True, SDate.Value, Pay)
                        Else
                            Call Add_Items_Gather11(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, CStr(.Item(0, k).Value), "", "", Val(.Item(7, k).Value), Val(.Item(8, k).Value), Val(.Item(9, k).Value), False, ras_all, True, SDate.Value, Pay)
                        End If
                        ' Here ras_all becomes a unit cost by dividing by the quantity: column 8
                        ' in Mgather mode, column 9 otherwise. For example, 120 over quantity 4
                        ' gives 30. A zero quantity gives 0.
                        If Not Val(.Item(8, k).Value) = 0 And Users_Check(11) Then
                            ras_all = ras_all / Val(.Item(8, k).Value)
                            ras_all = Round(ras_all, Users_Digits)
                        ElseIf Not Val(.Item(9, k).Value) = 0 And Not Users_Check(11) Then
                            ras_all = ras_all / Val(.Item(9, k).Value)
                            ras_all = Round(ras_all, Users_Digits)
                        Else
                            ras_all = 0
                        End If

                        If Users_Check(11) Then 'Mgather
                            ' This writes the gather 'X' row, with Qty, UPrice = ras_all and Total
                            ' = Qty × ras_all rounded. The two modes read the grid with columns
                            ' shifted by one. The non-Mgather branch places columns 7 and 8 inline
                            ' as text literals instead of parameters.
                            Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & ras & "', '" & ras_R & "', @P9, 'X', 0, 0, " & Val(.Item(8, k).Value) & ", " & ras_all & ", " & Round(Val(.Item(8, k).Value) * ras_all, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, k).Value, .Item(1, k).Value, .Item(2, k).Value, .Item(3, k).Value, .Item(5, k).Value, .Item(4, k).Value, .Item(15, k).Value, .Item(6, k).Value, .Item(7, k).Value, .Item(9, k).Value)
                        Else
                            Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, k).Value) & "'," & " @P4, @P5, @P6, @P7, '" & ras & "', '" & ras_R & "', '" & Val(.Item(8, k).Value) & "', 'X', 0, 0, " & Val(.Item(9, k).Value) & ", " & ras_all & ", " & Round(Val(.Item(9, k).Value) * ras_all, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, k).Value, .Item(1, k).Value, .Item(2, k).Value, .Item(3, k).Value, .Item(4, k).Value, .Item(15, k).Value, .Item(5, k).Value, .Item(6, k).Value)
                        End If
                        If Users_Check(11) Then 'Mgather
                            ' The second call passes True and the real Serial/Color/Note style
                            ' cells, after the 'X' row is written.
                            Call Add_Items_Gather(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, CStr(.Item(0, k).Value), CStr(.Item(6, k).Value), CStr(.Item(7, k).Value), CStr(.Item(9, k).Value), Val(.Item(8, k).Value), True, ras_all, True, SDate.Value, Pay)
                        Else
                            Call Add_Items_Gather11(NumRec, "نقاط البيع", SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, CStr(.Item(0, k).Value), CStr(.Item(5, k).Value), CStr(.Item(6, k).Value), Val(.Item(7, k).Value), Val(.Item(8, k).Value), Val(.Item(9, k).Value), True, ras_all, True, SDate.Value, Pay)
                        End If
                        ' NumP is advanced so the product's own line gets the next Num.
                        NumP = NumP + 1
                    End If
                    If Users_Check(11) Then  'Mgather 
                        ' xPrice sums ras_all as it stands after the balance call. The total is
                        ' saved as SolRet in the Stock_F header.
                        Call Add_Items_Balance("نقاط البيع", SMoney.Text, SolM.Text, ras2, Send, .Item(2, k).Value, CStr(.Item(0, k).Value), CStr(.Item(6, k).Value), CStr(.Item(7, k).Value), CStr(.Item(9, k).Value), Val(.Item(8, k).Value), Val(.Item(12, k).Value), Val(.Item(13, k).Value), ras_all, NumRec, SDate.Value, Pay)
                        xPrice = Round(xPrice + ras_all, Users_Digits)
                        ' This is the product's own line, built from grid columns: Discount (10),
                        ' VAT (11), Qty (8), UPrice (12), Total (13), TVAT (14), SolRet = ras_all,
                        ' and the product's Gather flag.
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & ras & "', '" & ras_R & "', @P9, '', " & Val(.Item(10, k).Value) & ", " & Val(.Item(11, k).Value) & ", " & Val(.Item(8, k).Value) & ", " & Val(.Item(12, k).Value) & ", " & Val(.Item(13, k).Value) & ", " & Val(.Item(14, k).Value) & ", " & ras_all & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, k).Value, .Item(1, k).Value, .Item(2, k).Value, .Item(3, k).Value, .Item(5, k).Value, .Item(4, k).Value, .Item(15, k).Value, .Item(6, k).Value, .Item(7, k).Value, .Item(9, k).Value)
                        ' A Stock_D price entry keyed by SCode and the product code is written
                        ' only when the unit price is non-zero. Type comes from grid column 9 in
                        ' Mgather mode and from the product's Type1 otherwise.
                        If Not Val(.Item(12, k).Value) = 0 Then
                            Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SCode & "', @P0, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, k).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P1", .Item(2, k).Value, .Item(9, k).Value)
                        End If
                    Else
                        Call Add_Items_Balance11("نقاط البيع", SMoney.Text, SolM.Text, ras2, Send, .Item(2, k).Value, CStr(.Item(0, k).Value), CStr(.Item(5, k).Value), CStr(.Item(6, k).Value), Val(.Item(7, k).Value), Val(.Item(8, k).Value), Val(.Item(9, k).Value), Val(.Item(12, k).Value), Val(.Item(13, k).Value), ras_all, NumRec, SDate.Value, Pay)
                        xPrice = Round(xPrice + ras_all, Users_Digits)
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, k).Value) & "'," & " @P4, @P5, @P6, @P7, '" & ras & "', '" & ras_R & "', '" & Val(.Item(8, k).Value) & "', '', " & Val(.Item(10, k).Value) & ", " & Val(.Item(11, k).Value) & ", " & Val(.Item(9, k).Value) & ", " & Val(.Item(12, k).Value) & ", " & Val(.Item(13, k).Value) & ", " & Val(.Item(14, k).Value) & ", " & ras_all & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, k).Value, .Item(1, k).Value, .Item(2, k).Value, .Item(3, k).Value, .Item(4, k).Value, .Item(15, k).Value, .Item(5, k).Value, .Item(6, k).Value)
                        If Not Val(.Item(12, k).Value) = 0 Then
                            Call Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", '" & SCode & "', @P0, '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, k).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P1", .Item(2, k).Value, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString)
                        End If
                    End If
                    ' The Stock_A table is emptied so the next row's lookup does not find this
                    ' product at Rows(0).
                    DS.Tables("Stock_A").Clear()

                    NumP = NumP + 1
                    ' PassGo is checked after the balance calls. When it is set, a warning is
                    ' shown but the save continues.
                    If PassGo Then
                        MsgBox("The product qty " & .Item(2, k).Value & " - " & .Item(3, k).Value & " is negative", vbExclamation, STitle)
                    End If
                End If
            Next
        End With

        ' j numbers the ACC_E lines of this journal from 1, in grid order.
        j = 1
        Dim Ras22 As Double
        With DG2
            For k2 = 0 To .RowCount - 1
                If Not .Item(2, k2).Value = "" Then
                    Call Read_To_DataSet_P("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, "" & .Item(2, k2).Value)
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        ' Column 11 takes the account's Number from ACC_A, or 0 when the code is
                        ' not found. The insert uses it as NumCode.
                        .Item(11, k2).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Else
                        .Item(11, k2).Value = 0
                    End If
                    ' Column 9 becomes NumDoc in ACC_E. It is NumRec when column 5 has text and 0
                    ' otherwise. The later ACC_E update "Where [NumDoc] = NumRec" therefore
                    ' touches only lines that had column 5 filled.
                    If Trim(.Item(5, k2).Value) = "" Then
                        .Item(9, k2).Value = 0
                    End If
                    If Not Trim(.Item(5, k2).Value) = "" Then
                        .Item(9, k2).Value = NumRec
                    End If
                    ' A blank currency, or one equal to the document currency, uses the document
                    ' rate SolM and RMoney. RMoney is also written back into column 8. Otherwise
                    ' the row's own currency (column 6), rate (column 7) and RMoney (column 8) are
                    ' used.
                    If .Item(6, k2).Value = "" Or .Item(6, k2).Value = SMoney.Text Then
                        Ras22 = SolM.Text : iSolM = SMoney.Text : iMoney = RMoney.Text
                        .Item(8, k2).Value = iMoney
                    Else
                        Ras22 = .Item(7, k2).Value : iSolM = .Item(6, k2).Value : iMoney = .Item(8, k2).Value
                    End If
                    ' "Not iMoney <> """ is true when iMoney is empty. In that case RMoney is
                    ' looked up in ACC_Y by currency; if nothing is found, iMoney stays empty.
                    If Not iMoney <> "" Then
                        Call Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & iSolM & "'", "ACC_Y", DS)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then iMoney = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                    End If
                    ' Maden comes from column 0 and Daen from column 1. Code, name, note and
                    ' SNumDoc go in as parameters from columns 2 to 5. NumInv comes from column 10
                    ' and NumDoc from column 9.
                    Call Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumQ & ", " & j & ", '" & iSolM & "', '" & iMoney & "', " & Ras22 & ", " & Val(.Item(11, k2).Value) & ", @P0, @P1, " & Val(.Item(0, k2).Value) & ", " & Val(.Item(1, k2).Value) & ", @P2, " & Change_To_String(False) & ", 'Invoices', " & Val(.Item(10, k2).Value) & ", @P3, " & Val(.Item(9, k2).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'", .Item(2, k2).Value, .Item(3, k2).Value, .Item(4, k2).Value, .Item(5, k2).Value)
                    ' Only for a sent document, Make_HR receives the debit amount with True when
                    ' it is non-zero, otherwise the credit amount with False. A negative result
                    ' shows a credit-limit warning, and the save continues.
                    If Send = True Then
                        If Not Val(.Item(0, k2).Value) = 0 Then
                            If Make_HR(Val(.Item(0, k2).Value), Ras22, iSolM, True, .Item(2, k2).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("The account " & .Item(2, k2).Value & " - " & .Item(3, k2).Value & " exceeded credit limit", vbExclamation, STitle)
                            End If
                        Else
                            If Make_HR(Val(.Item(1, k2).Value), Ras22, iSolM, False, .Item(2, k2).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("The account " & .Item(2, k2).Value & " - " & .Item(3, k2).Value & " exceeded credit limit", vbExclamation, STitle)
                            End If
                        End If
                    End If
                    j = j + 1
                    ' DS.Clear empties every table in DS, so the next row's ACC_A and ACC_Y reads
                    ' start from an empty set.
                    DS.Clear()
                End If
            Next
        End With

        ' iSolM is reused as the posting-status label. The Arabic text goes into SSend and its
        ' To_English form into SSendE in both headers.
        If Send = True Then
            iSolM = "مرحل"
        Else
            iSolM = "غير مرحل"
        End If

        ' "Shift 4" marks the journal with Code 7 and the 'Products Out' labels. Any other type
        ' gets Code 8 and 'POS Cash'.
        If TPay.Text = "Shift 4" Then
            gStr = "[Code] = 7, [NoInv] = 'إخراج', [NoInvE] = 'Products Out', "
        Else
            gStr = "[Code] = 8, [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', "
        End If

        ' This fills the placeholder ACC_D row. NumInv links it to the stock record NumRec, and
        ' Audit is reset to False.
        Call Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Date] = '" & Format(SDate.Value, S_Date) & "', [NumRec] = @P0, [NumInv] = " & NumRec & ", " & gStr & "[Maden] = " & Maden & ", [Daen] = " & Daen & ", [Betwen] = " & Betwen & ", [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', [SolM] = " & Val(SolM.Text) & ", [Note] = @P1, [Audit] = " & Change_To_String(False) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & iSolM & "', [SSendE] = '" & To_English(iSolM) & "', [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ, NumInv.Text, Note.Text)

        ' The stock header uses CodeInv 2 for "Shift 4" and 8 otherwise, with the same label pair
        ' as the journal.
        If TPay.Text = "Shift 4" Then
            gStr = "[CodeInv] = 2, [NoInv] = 'إخراج', [NoInvE] = 'Products Out', "
        Else
            gStr = "[CodeInv] = 8, [NoInv] = 'نقاط البيع', [NoInvE] = 'POS Cash', "
        End If

        ' A CPay of -1 is stored as 0.
        If CPay = -1 Then CPay = 0
        ' This fills the placeholder Stock_F row. Its NumRec column receives NumQ, so the stock
        ' and journal headers point at each other. NumOrder is the current time as hour:minute
        ' without padding, for example 9:5.
        Call Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [Pay] = '" & Pay & "', [Date] = '" & Format(SDate.Value, S_Date) & "', [NumInv] = @P0, [NumOrder] = '" & Now.Hour & ":" & Now.Minute & "', [NumRec] = " & NumQ & ", " & gStr & "[Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", [SolD] = " & SolD & ", [SolPay] = " & SolPay & ", [SolRet] = " & xPrice & ", [Payment] = " & Payment & ", [Discount] = " & Discount & ", [MVAT] = " & Val(MVAT.Text) & ", [SolOther] = " & Val(SolOther.Text) & ", [Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', [SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", [Code] = '" & SCode & "', [Name] = @P1, [NCustomer] = " & NCustomer & ", [CCode] = '" & CCode & "', [Customer] = @P2, [TSaleE] = '" & TSale.Text & "', [TSale] = '" & To_Arabic(TSale.Text) & "', [PayTime] = " & Val(PayTime.Text) & ", [TPayE] = '" & TPay.Text & "', [TPay] = '" & To_Arabic(TPay.Text) & "', [Note] = @P3, [CPay] = " & CPay & ", [SalesMan] = @P4, [Audit] = " & Change_To_String(Audit.Checked) & ", [Send] = " & Change_To_String(Send) & ", [SSend] = '" & iSolM & "', [PayE] = '" & PayE & "', [SSendE] = '" & To_English(iSolM) & "', [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec, NumInv.Text, SName.Text, Customer.Text, Note.Text, SalesMan.Text)
        ' The header's account code and name and the invoice number are copied onto every ACC_E
        ' line whose NumDoc is this stock record.
        Call Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", [Code] = '" & SCode & "', [Name] = @P0, [SNumDoc] = @P1", " Where [NumDoc] = " & NumRec, SName.Text, NumInv.Text)
        ' For each such line, Audit is cleared on the ACC_D row whose Number equals the line's
        ' Number. For lines written above, that Number is NumQ.
        Call Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        For k3 = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Call Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(k3).Item("Number").ToString)
        Next k3
        DS.Clear()
        Garsarex()
        Me.Cursor = Cursors.Default
        ' The window title shows the user and the voucher number NumB chosen for this save.
        Me.Text = "Point of Sale Cash / " & Users_UserName & " - " & NumB
        Exit Sub
' On any error the cursor is restored, the message is shown, and Ok is set to False so the caller
' can tell the save did not finish.
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

End Class
