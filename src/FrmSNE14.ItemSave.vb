Imports ADODB
Imports MySql.Data.MySqlClient

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Partial Public Class FrmSNE14
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the invoice on the form in fixed stages. It first makes sure the Stock_F and ACC_D
    ''' header records exist. It then writes one Stock_G line per item row of DG, creating missing
    ''' Stock_A items along the way, and one ACC_E line per account row of DG2. Last, it fills both
    ''' headers, which point at each other. Any runtime error jumps to SS_Save_Err, which sets Ok to
    ''' False; Ok is never set to True here, so the caller must set it beforehand.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Dim I, X As Integer
        Dim DB1 As Double
        Dim SE1, SD1, SR1, SS1 As String
        Dim DB As Double
        Dim DB2 As Double
        SS1 = "" : SR1 = "" : SE1 = "" : SD1 = ""
        Me.Cursor = Cursors.WaitCursor

        ' Runs before NumRec and NumQ are assigned below, so on a new invoice it receives them as
        ' 0. Its result replaces SolPay before SolD is added on.
        SolPay.Text = RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))
        ' Val on both sides keeps this numeric: a SolPay of 100 and a SolD of 15 give 115, which
        ' is then stored back as text.
        SolPay.Text = Val(SolPay.Text) + Val(SolD.Text)

        ' On a new invoice a blank Stock_F record is created first, because every Stock_G and
        ' Stock_D row below is keyed by NumRec. Its fields are filled only at the Data_UpDate near
        ' the end.
        If NumRec = 0 Then Call Read_NumB_Stock_F(NoInv, NumB, "") : NumRec = Add_Rec_Empty(13, "Stock_F")

        ' In the same way, a blank ACC_D record supplies NumQ, which keys the ACC_E rows written
        ' in the DG2 loop.
        If NumQ = 0 Then Call Read_NumB_ACC_D(NoInv, ACC_D_NumB, SD1) : NumQ = Add_Rec_Empty(12, "ACC_D")

        ' DB2 sums the per-row DB1 values, rounded to Users_Digits, and ends up in Stock_F SolRet.
        ' NumP is the 1-based line number stored in Stock_G [Num].
        DB2 = 0
        NumP = 1

        With DG

            ' Rows with an empty column 2 are skipped entirely and do not use up a NumP value.
            For I = 0 To .RowCount - 1
                If .Item(2, I).Value <> "" Then

                    ' Doubling single quotes keeps a code containing an apostrophe inside the SQL
                    ' literal.
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, I).Value, "'", "''") & "'", "Stock_A", DS)

                    ' When the code is not in Stock_A, the item is created. Stock_V is matched by
                    ' the name in column 0 and Stock_W by the name in column 1, each added if
                    ' absent, and then a new Stock_A row is added.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then

                        DS.Tables("Stock_A").Clear()
                        Call Read_To_DataSet_P("SELECT * FROM [Stock_V] Where [Name] = @P0", "Stock_V", DS, "" & .Item(0, I).Value)

                        If DS.Tables("Stock_V").Rows.Count = 0 Then

                            ' A new code comes from Read_SCode_Stock. A blank record is added and
                            ' then filled with that code and the grid name.
                            SE1 = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Call Data_UpDate("Stock_V", "[Code] = '" & SE1 & "', " & "[Name] = @P0", " Where [Number] = " & T_NumRec, .Item(0, I).Value)

                        End If

                        DS.Tables("Stock_V").Clear()
                        Call Read_To_DataSet_P("SELECT * FROM [Stock_W] Where [Name] = @P0", "Stock_W", DS, "" & .Item(1, I).Value)

                        If DS.Tables("Stock_W").Rows.Count = 0 Then

                            SE1 = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Call Data_UpDate("Stock_W", "[Code] = '" & SE1 & "', " & "[Name] = @P0", " Where [Number] = " & T_NumRec, .Item(1, I).Value)

                        Else
                            SE1 = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                        End If

                        DS.Tables("Stock_W").Clear()
                        ' tNumInv holds the number of the blank Stock_A record that the update
                        ' below fills.
                        tNumInv = Add_Rec_Empty(1, "Stock_A")

                        ' Users_Check(11) selects the grid layout. With it, Mensure, Color and
                        ' Type1 come from columns 6, 7 and 9; without it, Mensure and Color come
                        ' from columns 5 and 6. Every later read that branches on this flag must
                        ' follow the same layout.
                        If Users_Check(11) = True Then

                            Call Data_UpDate("Stock_A",
                                "[Code] = @P0, " &
                                "[NameA] = @P1, " &
                                "[SGroup] = @P2, " &
                                "[Mensure] = @P3, " &
                                "[Color] = @P4, " &
                                "[Money] = '" & SMoney.Text & "', " &
                                "[RMoney] = '" & RMoney.Text & "', " &
                                "[Type1] = @P5, " &
                                "[Serial1] = @P6",
                                " Where [Number] = " & tNumInv, .Item(2, I).Value, .Item(3, I).Value, .Item(1, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, .Item(4, I).Value
                            )

                        Else

                            Call Data_UpDate("Stock_A",
                                "[Code] = @P0, " &
                                "[NameA] = @P1, " &
                                "[SGroup] = @P2, " &
                                "[Mensure] = @P3, " &
                                "[Color] = @P4, " &
                                "[Money] = '" & SMoney.Text & "', " &
                                "[RMoney] = '" & RMoney.Text & "', " &
                                "[Serial1] = @P5",
                                " Where [Number] = " & tNumInv, .Item(2, I).Value, .Item(3, I).Value, .Item(1, I).Value, .Item(5, I).Value, .Item(6, I).Value, .Item(4, I).Value
                            )

                        End If

                        ' Re-reads the new item so that Rows(0) of Stock_A is valid for the name,
                        ' Number, Gather, Serial and Type reads that follow.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(.Item(2, I).Value, "'", "''") & "'", "Stock_A", DS)

                    End If

                    ' A blank column 16 or 17 falls back to the invoice date. A value that CDate
                    ' cannot parse raises an error and aborts the save.
                    If .Item(16, I).Value = "" Then

                        SE1 = Format(SDate.Value, S_Date)

                    Else

                        SE1 = Format(CDate(.Item(16, I).Value), S_Date)

                    End If

                    If .Item(17, I).Value = "" Then

                        SD1 = Format(SDate.Value, S_Date)

                    Else

                        SD1 = Format(CDate(.Item(17, I).Value), S_Date)

                    End If

                    ' DB spreads SolOther minus SolH over the lines in proportion to column 13.
                    ' For example, with a Total of 1000, a column 13 of 250, SolOther 60 and SolH
                    ' 20, the row gets 250*40/1000 = 10. A zero Total gives 0 and avoids dividing
                    ' by zero.
                    If Val(Total.Text) = 0 Then

                        DB = 0

                    Else

                        DB = Math.Round(Val(.Item(13, I).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)

                    End If

                    ' Unless column 1 is "*", the grid name is replaced with the stored NameA, so
                    ' Stock_G keeps the catalogue name.
                    If .Item(1, I).Value <> "*" Then .Item(3, I).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString

                    ' DB1 is passed into the call, and its value afterwards is what is added to
                    ' DB2 and written as the row's SolRet.
                    If Users_Check(11) = True Then

                        Call Add_Items_Balance(NoInv, SMoney.Text, SolM.Text, DB, Send,
                            .Item(2, I).Value, .Item(0, I).Value,
                            .Item(6, I).Value, .Item(7, I).Value,
                            .Item(9, I).Value, Val(.Item(8, I).Value),
                            Val(.Item(12, I).Value), Val(.Item(13, I).Value), DB1, NumRec, SDate.Value, Pay.Text)

                        DB2 = Math.Round(DB2 + DB1, Users_Digits)

                        ' Columns 10 to 15 map the same way in both layouts (Discount, VAT,
                        ' UPrice, Total, TVAT, Note). Qty comes from column 8 here but from column
                        ' 9 in the other branch. TypeE is always written empty.
                        Call Data_Insert("Stock_G",
                        "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                        CStr(NumRec) & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(15, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "'" & ", '" & SqlText(.Item(7, I).Value) & "', '" & SE1 & "', '" & SD1 & "', " & "'" & SqlText(.Item(9, I).Value) & "', " & "'" & "" & "', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & DB1 & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))

                        ' A Stock_D row is written only for a nonzero unit price in column 12. Its
                        ' Type comes from column 9 in this layout and from the item's Type1 in the
                        ' other.
                        If Val(.Item(12, I).Value) <> 0 Then Call Data_Insert("Stock_D",
                        "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]",
                        CStr(NumRec) & ", '" & SqlText(SCode.Text) & "', " & "'" & SqlText(.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SqlText(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & SqlText(.Item(9, I).Value) & "'")

                    Else

                        Call Add_Items_Balance11(NoInv, SMoney.Text, SolM.Text, DB, Send,
                        .Item(2, I).Value, .Item(0, I).Value,
                        .Item(5, I).Value, .Item(6, I).Value,
                        Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), DB1, NumRec, SDate.Value, Pay.Text)

                        DB2 = Math.Round(DB2 + DB1, Users_Digits)

                        ' In this layout Serial and Type are written from Val of columns 7 and 8,
                        ' so they are stored as numbers in text form.
                        Call Data_Insert("Stock_G",
                        "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]",
                        CStr(NumRec) & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & Val(.Item(7, I).Value) & "'," & " '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(15, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "'" & ", '" & SE1 & "', '" & SD1 & "', '" & Val(.Item(8, I).Value) & "', '" & "" & "', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & ", " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & DB1 & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))

                        If Val(.Item(12, I).Value) <> 0 Then Call Data_Insert("Stock_D",
                        "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]",
                        CStr(NumRec) & ", '" & SqlText(SCode.Text) & "', " & "'" & SqlText(.Item(2, I).Value) & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SqlText(SMoney.Text) & "', " & Val(SolM.Text) & ", '" & SqlText(DS.Tables("Stock_A").Rows(0).Item("Type1").ToString) & "'")

                    End If

                    ' Column 4 is treated as a new Stock_C entry only when it is non-empty and
                    ' matches neither Serial1 nor Serial2 of the item. An existing Color and Code
                    ' pair is not inserted again.
                    If .Item(4, I).Value <> "" And .Item(4, I).Value <> DS.Tables("Stock_A").Rows(0).Item("Serial1").ToString And .Item(4, I).Value <> DS.Tables("Stock_A").Rows(0).Item("Serial2").ToString Then

                        Call Read_To_DataSet_P("SELECT * FROM [Stock_C] Where [Color] = @P0 And [Code] = @P1", "Stock_C", DS, "" & .Item(4, I).Value, "" & .Item(2, I).Value)

                        If DS.Tables("Stock_C").Rows.Count = 0 Then

                            ' Type '1' is used only when Users_Check(11) is on and column 9 equals
                            ' the item's Type2; every other case stores '0'.
                            If Users_Check(11) = True And .Item(9, I).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then

                                Call Data_Insert("Stock_C",
                                "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]",
                                DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", " & "0, " & "@P0, @P1, " & "'" & "" & "', @P2, " & "'1', 0, '', 0, 0", .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value)

                            Else

                                Call Data_Insert("Stock_C",
                                "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]",
                                DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", " & "0, " & "@P0, @P1, " & "'" & "" & "', @P2, " & "'0', 0, " & "'', 0, 0", .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value)

                            End If

                        End If

                        DS.Tables("Stock_C").Clear()

                    End If

                    ' Clears the table before the next row's lookup, since that lookup reads
                    ' Rows(0).
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1

                    ' PassGo is not assigned in this method. While it is True, every processed row
                    ' shows this warning without stopping the save.
                    If PassGo = True Then MsgBox("The product qty " & .Item(2, I).Value & " - " & .Item(3, I).Value & " is negative", MsgBoxStyle.Exclamation, STitle)

                End If

            Next I

        End With

        ' J numbers the ACC_E lines from 1 into [Num], and advances only for rows with a code.
        J = 1

        With DG2

            For X = 0 To .RowCount - 1

                If .Item(2, X).Value <> "" Then

                    ' Column 11 receives the matching ACC_A Number, or 0 when the code is unknown,
                    ' and is later written as NumCode.
                    Call Read_To_DataSet_P("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, "" & .Item(2, X).Value)

                    If DS.Tables("ACC_A").Rows.Count > 0 Then

                        .Item(11, X).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString

                    Else

                        .Item(11, X).Value = 0

                    End If

                    ' Column 9 becomes the ACC_E NumDoc: NumRec when column 5 has text, otherwise
                    ' 0. Rows given NumRec are later overwritten by the update keyed on NumDoc.
                    If Trim(.Item(5, X).Value) = "" Then .Item(9, X).Value = 0

                    If Trim(.Item(5, X).Value) <> "" Then .Item(9, X).Value = NumRec

                    ' A blank row currency, or one equal to SMoney, takes the invoice currency,
                    ' its SolM rate and RMoney, and RMoney is written back to column 8. Any other
                    ' currency uses the row's own rate and RMoney from columns 7 and 8.
                    If .Item(6, X).Value = "" Or .Item(6, X).Value = SMoney.Text Then
                        DB = SolM.Text
                        SS1 = SMoney.Text
                        SR1 = RMoney.Text
                        .Item(8, X).Value = SR1
                    Else
                        DB = .Item(7, X).Value
                        SS1 = .Item(6, X).Value
                        SR1 = .Item(8, X).Value
                    End If

                    ' When no RMoney is known, it is looked up in ACC_Y by currency. If no row
                    ' matches, it stays empty.
                    If SR1 = "" Then

                        Call Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & SS1 & "'", "ACC_Y", DS)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then SR1 = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString

                    End If

                    ' Column 0 is stored as Maden and column 1 as Daen. Columns 4 and 5 become
                    ' Note and SNumDoc, and column 10 becomes NumInv.
                    Call Data_Insert("ACC_E",
                    "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]",
                    CStr(NumQ) & ", " & CStr(J) & ", '" & SS1 & "', '" & SR1 & "', " & CStr(DB) & ", " &
                    CStr(Val(.Item(11, X).Value)) & ", @P0, @P1, " & Val(.Item(0, X).Value) & ", " & Val(.Item(1, X).Value) & ", @P2, " & Change_To_String(False) & ", 'Invoices', " & Val(.Item(10, X).Value) & ", @P3, " & Val(.Item(9, X).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'", .Item(2, X).Value, .Item(3, X).Value, .Item(4, X).Value, .Item(5, X).Value)

                    ' Only when Send is set is Make_HR called. It uses the debit amount with True
                    ' when column 0 is nonzero, otherwise the credit amount with False. A negative
                    ' result only warns; the save continues.
                    If Send = True Then

                        If Val(.Item(0, X).Value) <> 0 Then

                            If Make_HR(Val(.Item(0, X).Value), DB, SS1, True, .Item(2, X).Value, NumQ, SDate.Value) < 0 Then

                                MsgBox("The account " & .Item(2, X).Value & " - " & .Item(3, X).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)

                            End If

                        Else

                            If Make_HR(Val(.Item(1, X).Value), DB, SS1, False, .Item(2, X).Value, NumQ, SDate.Value) < 0 Then

                                MsgBox("The account " & .Item(2, X).Value & " - " & .Item(3, X).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)

                            End If

                        End If

                    End If

                    ' DS.Clear empties every table in DS, including ACC_A and ACC_Y, so the next
                    ' row's lookups start empty.
                    J = J + 1 : DS.Clear()

                End If

            Next X

        End With

        ' SS1 is concatenated into the Stock_F SET list between SSend and SSendE, so it must be
        ' empty here to add nothing.
        SS1 = ""

        ' SR1 is reused to hold one of two fixed status labels chosen by Send. Both ACC_D and
        ' Stock_F store it as SSend, and its To_English result as SSendE.
        If Send = True Then SR1 = "مرحل" Else SR1 = "غير مرحل"

        ' ACC_D points at the Stock_F record through [NumInv] = NumRec, and @P0 stores
        ' NumInv.Text. Maden, Daen and Betwen are used as they stand and are not computed in this
        ' method.
        Call Data_UpDate("ACC_D",
        "[NumB] = " & ACC_D_NumB & ", " &
        "[Code] = 7, " &
        "[Date] = '" & Format(SDate.Value, S_Date) & "', " &
        "[NumRec] = @P0, " &
        "[NumInv] = " & NumRec & ", " &
        "[NoInvE] = '" & NoInv & "', " &
        "[NoInv] = '" & To_Arabic(NoInv) & "', " &
        "[Maden] = " & Maden & ", " &
        "[Daen] = " & Daen & ", " &
        "[Betwen] = " & Betwen & ", " &
        "[Money] = '" & SMoney.Text & "', " &
        "[RMoney] = '" & RMoney.Text & "', " &
        "[SolM] = " & Val(SolM.Text) & ", " &
        "[Note] = '" & Replace(Note.Text, "'", "''") & "', " &
        "[Audit] = " & Change_To_String(False) & ", " &
        "[SP] = " & Change_To_String(SP.Checked) & ", " &
        "[Send] = " & Change_To_String(Send) & ", " &
        "[SSend] = '" & SR1 & "', " &
        "[SSendE] = '" & To_English(SR1) & "', " &
        "[UserName] = '" & Users_UserName & "', " &
        "[LastDate] = '" & Format(Now.Date, S_Date) & "'",
         " Where [Number] = " & NumQ, NumInv.Text)

        ' Stock_F points back to ACC_D through [NumRec] = NumQ. SolRet takes the DB2 total built
        ' in the item loop. @P0 to @P5 bind NumInv, NumOrder, SCode, SName, Customer and SalesMan
        ' in that order.
        Call Data_UpDate("Stock_F",
        "[NumB] = " & NumB & ", " &
        "[CodeInv] = 2, " &
        "[Date] = '" & Format(SDate.Value, S_Date) & "', " &
        "[NumInv] = @P0, " &
        "[NumOrder] = @P1, " &
        "[NumRec] = " & NumQ & ", " &
        "[CPay] = 0, " &
        "[NoInvE] = '" & NoInv & "', " &
        "[NoInv] = '" & To_Arabic(NoInv) & "', " &
        "[Total] = " & Val(Total.Text) & ", " &
        "[SolNet] = " & Val(SolNet.Text) & ", " &
        "[SolH] = " & Val(SolH.Text) & ", " &
        "[SolOther] = " & Val(SolOther.Text) & ", " &
        "[SolD] = " & Val(SolD.Text) & ", " &
        "[SolPay] = " & Val(SolPay.Text) & ", " &
        "[SolRet] = " & DB2 & ", " &
        "[MVAT] = " & CStr(MVAT) & ", " &
        "[Discount] = " & Val(Discount.Text) & ", " &
        "[Money] = '" & SMoney.Text & "', " &
        "[RMoney] = '" & RMoney.Text & "', " &
        "[SolM] = " & Val(SolM.Text) & ", " &
        "[NumCode] = " & NumCode & ", " &
        "[Code] = @P2, " &
        "[Name] = @P3, " &
        "[Customer] = @P4, " &
        "[TSaleE] = '" & TSale.Text & "', " &
        "[TSale] = '" & To_Arabic(TSale.Text) & "', " &
        "[Pay] = '" & Pay.Text & "', " &
        "[TPayE] = '" & TPay.Text & "', " &
        "[TPay] = '" & To_Arabic(TPay.Text) & "', " &
        "[PayTime] = " & Val(PayTime.Text) & ", " &
        "[Note] = '" & Replace(Note.Text, "'", "''") & "', " &
        "[SalesMan] = @P5, " &
        "[Audit] = " & Change_To_String(Audit.Checked) & ", " &
        "[SP] = " & Change_To_String(SP.Checked) & ", " &
        "[Send] = " & Change_To_String(Send) & ", " &
        "[SSend] = '" & SR1 & "', " & SS1 & "[SSendE] = '" & To_English(SR1) & "', " &
        "[UserName] = '" & Users_UserName & "', " &
        "[LastDate] = '" & Format(Now.Date, S_Date) & "'",
         " Where [Number] = " & NumRec, NumInv.Text, NumOrder.Text, SCode.Text, SName.Text, Customer.Text, SalesMan.Text)

        ' Every ACC_E row linked to this invoice by NumDoc, including DG2 rows with text in column
        ' 5, gets the invoice's NumCode, SCode, SName and NumInv.Text.
        Call Data_UpDate("ACC_E",
        "[NumCode] = " & NumCode & ", " & "[Code] = @P0, " & "[Name] = @P1, " & "[SNumDoc] = @P2",
         " Where [NumDoc] = " & NumRec, SCode.Text, SName.Text, NumInv.Text)

        Call Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)

        ' Each ACC_E Number found is used as an ACC_D Number, and that ACC_D record's Audit is set
        ' to False.
        For I = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Call Data_UpDate("ACC_D",
        "[Audit] = " & Change_To_String(False),
         " Where [Number] = " & DS.Tables("ACC_E").Rows(I).Item("Number").ToString)
        Next I
        DS.Clear()

        ' Called only after all records are written.
        Call Majed()

        Me.Cursor = Cursors.Default : Text = "Entry Note / " & Users_UserName & " - " & CStr(NumB)

        Exit Sub
' Writes made before an error stay in place; nothing here rolls them back. The cursor is restored
' before the message is shown.
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
End Class
