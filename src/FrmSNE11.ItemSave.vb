Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Data.OleDb

Partial Public Class FrmSNE11
    Inherits System.Windows.Forms.Form

#Region "FrmSNE11 Function"
#Region "Save"
    ''' <summary>
    ''' Saves the sales invoice on the form to the database in one pass. It first recomputes SolPay
    ''' and, for a new invoice, creates empty Stock_F and ACC_D header records whose numbers, NumRec
    ''' and NumQ, then key every detail row. Each DG item row is resolved to a Stock_A record,
    ''' creating that record and its Stock_V and Stock_W name records when the code is unknown, and
    ''' written as Stock_G lines, with extra component lines for Gather items. Each DG2 account row
    ''' becomes an ACC_E line under NumQ, checked through Make_HR when Send is set. Last, the ACC_D
    ''' and Stock_F headers are updated and Majed is called; any error jumps to one handler that
    ''' sets Ok to False.
    ''' </summary>
    Private Sub SS_Save()
        ' Every step below shares this handler, so a failure partway stops the save. Rows already
        ' inserted or updated before the error are not undone in this method.
        On Error GoTo SS_Save_Err
        ' T_CodeA holds a newly read Stock_V or Stock_W code. The two money strings hold the
        ' currency used for the current DG2 account row.
        Dim T_CodeA As String = ""
        Dim T_RMoney As String = ""
        Dim T_SMoney As String = ""
        Dim T_DateInv As String
        Dim T_DateEndInv As String
        Dim T_SSend As String

        ' T_cGroup is one row's share of the header's other charges. T_Qty is reused per row for
        ' the gather price and the value passed to the balance calls. T_SolRet sums those T_Qty
        ' values for the Stock_F header.
        Dim T_cGroup As Double
        Dim T_Qty As Double
        Dim T_SolRet As Double

        Dim I As Integer, I1 As Integer

        Me.Cursor = Cursors.WaitCursor
        ' SolPay is replaced by what RemoveItemsAndAccountsBalance returns for the current NumRec,
        ' NumQ and ACC_D_NumB, then SolD is added. For example, a returned 100 with SolD 20 gives
        ' 120. On a new invoice NumRec and NumQ are still 0 at this point.
        SolPay.Text = RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))
        SolPay.Text = Val(SolPay.Text) + Val(SolD.Text)

        ' A zero NumRec means no Stock_F header exists yet. NumB is passed to Read_NumB_Stock_F
        ' before the empty record is added, and both are written back into that header at the end.
        If NumRec = 0 Then
            Read_NumB_Stock_F("0", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        ' The ACC_D header follows the same pattern: ACC_D_NumB goes to Read_NumB_ACC_D and NumQ
        ' becomes the new record's number, which every ACC_E line and the final ACC_D update key
        ' on.
        If NumQ = 0 Then
            Read_NumB_ACC_D(NoInv, ACC_D_NumB, "")
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If
        ' T_SolRet and the line counter NumP start fresh on each save. NumP numbers the Stock_G
        ' lines from 1 in the order they are inserted.
        T_SolRet = 0
        NumP = 1
        With DG
            For I = 0 To .RowCount - 1
                ' Rows with an empty code in column 2, such as the grid's blank new row, are
                ' skipped entirely and take no line number.
                If .Item(2, I).Value <> "" Then
                    'اضافة قطع غيار
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, I).Value), "'", "''") & "'", "Stock_A", DS)
                    ' An unknown code has no Stock_A row, so one is built here. Stock_V is matched
                    ' by the column 0 name and Stock_W by the column 1 name, and a record is added
                    ' for a name that has none.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet_P("SELECT * FROM [Stock_V] Where [Name] = @P0", "Stock_V", DS, "" & .Item(0, I).Value)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            T_CodeA = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & T_CodeA & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(0, I).Value)
                        End If

                        ' Stock_V is cleared before Stock_W is read so the two lookups do not mix
                        ' in the shared dataset DS.
                        DS.Tables("Stock_V").Clear()
                        Read_To_DataSet_P("SELECT * FROM [Stock_W] Where [Name] = @P0", "Stock_W", DS, "" & .Item(1, I).Value)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            T_CodeA = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & T_CodeA & "', [Name] = @P0", " Where [Number] = " & T_NumRec, .Item(1, I).Value)
                        Else
                            T_CodeA = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                        End If

                        DS.Tables("Stock_W").Clear()

                        ' A new empty Stock_A record is added and filled from the row.
                        ' Users_Check(11) chooses between two column layouts: with it, Mensure and
                        ' Color come from columns 6 and 7 and Type1 from column 9; without it,
                        ' they come from columns 5 and 6 and no Type1 is written.
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        If Users_Check(11) Then
                            Data_UpDate("Stock_A", "[Code] = @P0, " & _
                                    "[NameA] = @P1, " & _
                                    "[SGroup] = @P2, " & _
                                    "[Mensure] = @P3, " & _
                                    "[Color] = @P4, " & _
                                    "[Money] = '" & SMoney.Text & "', " & _
                                    "[RMoney] = '" & RMoney.Text & "', " & _
                                    "[Type1] = @P5, " & _
                                    "[Serial1] = @P6", " Where [Number] = " & tNumInv, .Item(2, I).Value, .Item(3, I).Value, .Item(1, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, .Item(4, I).Value)
                        Else
                            Data_UpDate("Stock_A", "[Code] = @P0, " & _
                                    "[NameA] = @P1, " & _
                                    "[SGroup] = @P2, " & _
                                    "[Mensure] = @P3, " & _
                                    "[Color] = @P4, " & _
                                    "[Money] = '" & SMoney.Text & "', " & _
                                    "[RMoney] = '" & RMoney.Text & "', " & _
                                    "[Serial1] = @P5", " Where [Number] = " & tNumInv, .Item(2, I).Value, .Item(3, I).Value, .Item(1, I).Value, .Item(5, I).Value, .Item(6, I).Value, .Item(4, I).Value)
                        End If


                        ' The code is read again so that Rows(0) of Stock_A exists for the rest of
                        ' this row, which always reads the item from that table.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, I).Value), "'", "''") & "'", "Stock_A", DS)
                    End If
                    ' Start and end dates default to the invoice date SDate when their cells (16
                    ' and 17) are empty. Otherwise the cell is passed through CDate, so a non-date
                    ' text raises an error and goes to the handler.
                    If .Item(16, I).Value = "" Then T_DateInv = Format(SDate.Value, S_Date) Else T_DateInv = Format(CDate(.Item(16, I).Value), S_Date)
                    If .Item(17, I).Value = "" Then T_DateEndInv = Format(SDate.Value, S_Date) Else T_DateEndInv = Format(CDate(.Item(17, I).Value), S_Date)

                    ' The row's column 13 value takes a proportional share of SolOther minus SolH
                    ' over Total. For example, 200 with SolOther 50, SolH 10 and Total 1000 gives
                    ' 200 × 40 / 1000 = 8. A zero Total gives 0 and avoids dividing by zero.
                    If Val(Total.Text) <> 0 Then
                        T_cGroup = Math.Round(Val(.Item(13, I).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits)
                    Else
                        T_cGroup = 0
                    End If

                    ' A column 1 value of "*" keeps the name typed in column 3; any other value
                    ' replaces it with the stored NameA.
                    If .Item(1, I).Value <> "*" Then
                        .Item(3, I).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    End If
                    ' The Gather text is converted to a Boolean for the test. A gathered item
                    ' writes a header line, then its components, and only then the item's own
                    ' line.
                    If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString Then
                        If Users_Check(11) Then
                            ' The first gather call passes False and empty strings. T_Qty is read
                            ' right after it to price the header line, so the call's effect on
                            ' T_Qty matters here.
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, I).Value, "", "", "", Val(.Item(8, I).Value), False, T_Qty, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, I).Value, "", "", Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), False, T_Qty, True, SDate.Value, Pay.Text)
                        End If
                        ' T_Qty is divided by the row quantity, column 8 in one layout and column
                        ' 9 in the other, to get a unit price. For example, 300 over a quantity of
                        ' 4 gives 75. A zero quantity sets T_Qty to 0.
                        If Val(.Item(8, I).Value) <> 0 And Users_Check(11) Then
                            T_Qty = Math.Round(T_Qty / Val(.Item(8, I).Value), Users_Digits)
                        Else
                            If Val(.Item(9, I).Value) <> 0 And Users_Check(11) = False Then
                                T_Qty = Math.Round(T_Qty / Val(.Item(9, I).Value), Users_Digits)
                            Else : T_Qty = 0
                            End If

                        End If

                        ' The header line uses TypeE 'X' with zero Discount, VAT, TVAT and SolRet,
                        ' and Gather True. Its Total is the quantity times the unit price from
                        ' T_Qty.
                        If Users_Check(11) Then
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & T_DateInv & "', '" & T_DateEndInv & "', @P9, 'X', 0, 0, " & Val(.Item(8, I).Value) & ", " & T_Qty & ", " & Math.Round(Val(.Item(8, I).Value) * T_Qty, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(5, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value)
                        Else
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, I).Value) & "'," & " @P4, @P5, @P6, @P7, '" & T_DateInv & "', '" & T_DateEndInv & "', '" & Val(.Item(8, I).Value) & "', 'X', 0, 0, " & Val(.Item(9, I).Value) & ", " & T_Qty & ", " & Math.Round(Val(.Item(9, I).Value) * T_Qty, Users_Digits) & ", 0, 0, " & Change_To_String(True), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(5, I).Value, .Item(6, I).Value)
                        End If

                        ' The second gather call passes True with the row's own fields, after the
                        ' header line is inserted.
                        If Users_Check(11) Then
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), True, T_Qty, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), True, T_Qty, True, SDate.Value, Pay.Text)
                        End If
                        NumP = NumP + 1
                    End If
                    ' The balance call runs before the item line is inserted. Its resulting T_Qty
                    ' is both added into T_SolRet and written as this line's SolRet.
                    If Users_Check(11) Then
                        Add_Items_Balance(NoInv, SMoney.Text, SolM.Text, T_cGroup, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), T_Qty, NumRec, SDate.Value, Pay.Text)
                        T_SolRet = Math.Round(T_SolRet + T_Qty, Users_Digits)
                        ' In this layout columns 10, 11, 8, 12, 13 and 14 go to Discount, VAT,
                        ' Qty, UPrice, Total and TVAT, and Gather copies the Stock_A flag.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, @P4, @P5, @P6, @P7" & ", @P8, '" & T_DateInv & "', '" & T_DateEndInv & "', @P9, '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & T_Qty & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(5, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value)
                        ' A Stock_D record is written only when the unit price in column 12 is
                        ' non-zero, keyed by NumRec and the item code. Its Type comes from column
                        ' 9.
                        If Val(.Item(12, I).Value) <> 0 Then
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", @P0, '" & Replace(CStr(.Item(2, I).Value), "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P1", SCode.Text, .Item(9, I).Value)
                        End If
                    Else
                        ' In the second layout Serial is Val of column 7, Type is Val of column 8
                        ' and the quantity comes from column 9. Discount, VAT and the price
                        ' columns stay the same as in the first layout.
                        Add_Items_Balance11(NoInv, SMoney.Text, SolM.Text, T_cGroup, Send, .Item(2, I).Value, .Item(0, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(8, I).Value), Val(.Item(9, I).Value), Val(.Item(12, I).Value), Val(.Item(13, I).Value), T_Qty, NumRec, SDate.Value, Pay.Text)
                        T_SolRet = Math.Round(T_SolRet + T_Qty, Users_Digits)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", @P0, @P1, " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", @P2, @P3, '" & Val(.Item(7, I).Value) & "'," & " @P4, @P5, @P6, @P7, '" & T_DateInv & "', '" & T_DateEndInv & "', '" & Val(.Item(8, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & T_Qty & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString), .Item(0, I).Value, .Item(1, I).Value, .Item(2, I).Value, .Item(3, I).Value, .Item(4, I).Value, .Item(15, I).Value, .Item(5, I).Value, .Item(6, I).Value)
                        If Val(.Item(12, I).Value) <> 0 Then
                            ' In this layout the Stock_D Type is taken from the Stock_A record's
                            ' Type1, not from a grid column.
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], [UPrice], [Money], [SolM], [Type]", NumRec & ", @P0, '" & Replace(CStr(.Item(2, I).Value), "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " & Val(.Item(12, I).Value) & ", '" & SMoney.Text & "', " & Val(SolM.Text) & ", @P1", SCode.Text, DS.Tables("Stock_A").Rows(0).Item("Type1").ToString)
                        End If
                    End If

                    ' Stock_A is emptied so that the next row's lookup and its Rows(0) refer only
                    ' to that row's item.
                    DS.Tables("Stock_A").Clear()

                    NumP = NumP + 1
                    ' PassGo is checked after the row is saved. When it is set, the save only
                    ' shows a warning and carries on with the next row.
                    If PassGo Then MsgBox("The product qty " & .Item(2, I).Value & " - " & .Item(3, I).Value & " is negative", MsgBoxStyle.Exclamation, STitle)
                End If
            Next I
        End With

        '********************************************************************************************
        J = 1
        With DG2
            For I1 = 0 To .RowCount - 1
                If .Item(2, I1).Value <> "" Then


                    'اضافة حسابات
                    Read_To_DataSet_P("SELECT * FROM [ACC_A] Where [Code] = @P0", "ACC_A", DS, "" & .Item(2, I1).Value)
                    ' Column 11 receives the account's ACC_A Number, or 0 when the code is not
                    ' found. It is later written as the line's NumCode.
                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        .Item(11, I1).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Else
                        .Item(11, I1).Value = 0
                    End If

                    ' Column 9 becomes NumRec when column 5 has text and 0 otherwise. It is stored
                    ' as NumDoc, so only these lines are updated by the later update that keys on
                    ' NumDoc = NumRec.
                    If Trim(.Item(5, I1).Value) = "" Then .Item(9, I1).Value = 0
                    If Trim(.Item(5, I1).Value) <> "" Then .Item(9, I1).Value = NumRec
                    ' A blank currency or the invoice currency makes the line use the header's
                    ' SolM, SMoney and RMoney, and writes RMoney back into column 8. Any other
                    ' currency uses the row's own columns 7, 6 and 8.
                    If .Item(6, I1).Value = "" Or .Item(6, I1).Value = SMoney.Text Then
                        T_Qty = SolM.Text
                        T_SMoney = SMoney.Text
                        T_RMoney = RMoney.Text
                        .Item(8, I1).Value = T_RMoney
                    Else
                        T_Qty = .Item(7, I1).Value
                        T_SMoney = .Item(6, I1).Value
                        T_RMoney = .Item(8, I1).Value

                    End If
                    ' When no RMoney is known, it is taken from the first ACC_Y record with the
                    ' same Money. If there is none, it stays empty.
                    If T_RMoney = "" Then
                        Read_To_DataSet_P("SELECT * FROM [ACC_Y] Where [Money] = @P0", "ACC_Y", DS, T_SMoney)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then T_RMoney = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                    End If

                    ' Each line is numbered by J under the ACC_D header NumQ. Maden and Daen come
                    ' from columns 0 and 1, with SNumInv fixed to 'Invoices' and NumInv from
                    ' column 10.
                    Data_Insert("ACC_E", "[Number], [Num], [Money], [RMoney], [SolM], [NumCode], [Code], [Name], [Maden], [Daen], [Note], [Abeer], [SNumInv], [NumInv], [SNumDoc], [NumDoc], [Type], [NCustomer], [CCode], [Customer], [Date]", NumQ & ", " & J & ", @P0, @P1, " & T_Qty & ", " & Val(.Item(11, I1).Value) & ", @P2, @P3, " & Val(.Item(0, I1).Value) & ", " & Val(.Item(1, I1).Value) & ", @P4, " & Change_To_String(False) & ", 'Invoices', " & Val(.Item(10, I1).Value) & ", @P5, " & Val(.Item(9, I1).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'", T_SMoney, T_RMoney, .Item(2, I1).Value, .Item(3, I1).Value, .Item(4, I1).Value, .Item(5, I1).Value)
                    ' Only when Send is set is the line passed to Make_HR. A non-zero debit in
                    ' column 0 is passed with True, otherwise the credit in column 1 with False. A
                    ' negative result only warns and does not stop the save.
                    If Send Then
                        If Val(.Item(0, I1).Value) <> 0 Then
                            If Make_HR(Val(.Item(0, I1).Value), T_Qty, T_SMoney, True, .Item(2, I1).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("The account " & .Item(2, I1).Value & " - " & .Item(3, I1).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                            End If
                        Else
                            If Make_HR(Val(.Item(1, I1).Value), T_Qty, T_SMoney, False, .Item(2, I1).Value, NumQ, SDate.Value) < 0 Then
                                MsgBox("The account " & .Item(2, I1).Value & " - " & .Item(3, I1).Value & " exceeded credit limit", MsgBoxStyle.Exclamation, STitle)
                            End If

                        End If

                    End If
                    J = J + 1
                    ' DS.Clear empties every table in the dataset, ACC_A and any ACC_Y read
                    ' included, before the next account row.
                    DS.Clear()
                End If
            Next
        End With

        '*********************************************************************************************
        T_SMoney = ""
        ' The posting label follows Send. Its English form from To_English is stored beside it in
        ' both headers.
        If Send Then
            T_SSend = "مرحل"
        Else
            T_SSend = "غير مرحل"
        End If


        ' The ACC_D header is filled with Code 5, NumInv set to NumRec, NoInv in English and
        ' through To_Arabic, and the Maden, Daen and Betwen totals. Audit is written as False.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", [Code] = " & 5 & ", [Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumRec] = @P0, " & "[NumInv] = " & NumRec & ", " & "[NoInvE] = '" & NoInv & "', " & "[NoInv] = '" & To_Arabic(NoInv) & "', " & "[Maden] = " & Maden & ", " & "[Daen] = " & Daen & ", " & "[Betwen] = " & Betwen & ", " & "[Money] = '" & SMoney.Text & "', " & "[RMoney] = '" & RMoney.Text & "', " & "[SolM] = " & Val(SolM.Text) & ", " & "[Note] = @P1, " & "[Audit] = " & Change_To_String(False) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & T_SSend & "', " & "[SSendE] = '" & To_English(T_SSend) & "', " & "[UserName] = '" & Users_UserName & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ, NumInv.Text, Note.Text)
        '*********************************************************************************************


        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 0, [Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumInv] = @P0, " & "[NumOrder] = @P1, " & "[NumRec] = " & NumQ & ", " & "[CPay] = 0, " & "[NoInvE] = '" & NoInv & "', " & "[NoInv] = '" & To_Arabic(NoInv) & "', " & "[Total] = " & Val(Total.Text) & ", " & "[SolNet] = " & Val(SolNet.Text) & ", " & "[SolH] = " & Val(SolH.Text) & ", " & "[SolOther] = " & Val(SolOther.Text) & ", " & "[SolD] = " & Val(SolD.Text) & ", " & "[SolPay] = " & Val(SolPay.Text) & ", " & "[SolRet] = " & T_SolRet & ", " & "[MVAT] = " & MVAT & ", " & "[Discount] = " & Val(Discount.Text) & ", " & "[Money] = '" & SMoney.Text & "', " & "[RMoney] = '" & RMoney.Text & "', " & "[SolM] = " & Val(SolM.Text) & ", " & "[NumCode] = " & NumCode & ", " & "[Code] = @P2, " & "[Name] = @P3, " & "[NCustomer] = " & NCustomer & ", " & "[CCode] = @P4, " & "[Customer] = @P5, " & "[TSaleE] = '" & TSale.Text & "', " & "[TSale] = '" & To_Arabic(TSale.Text) & "', " & "[Pay] = '" & Pay.Text & "', " & "[TPayE] = '" & TPay.Text & "', " & "[TPay] = '" & To_Arabic(TPay.Text) & "', " & "[PayTime] = " & Val(PayTime.Text) & ", " & "[Note] = @P6, " & "[SalesMan] = @P7, " & "[Audit] = " & Change_To_String(Audit.Checked) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & T_SSend & "', " & T_SMoney & "[SSendE] = '" & To_English(T_SSend) & "', " & "[UserName] = '" & Users_UserName & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec, NumInv.Text, NumOrder.Text, SCode.Text, SName.Text, CCode.Text, Customer.Text, Note.Text, SalesMan.Text)


        ' Every ACC_E line whose NumDoc equals NumRec gets the supplier code, name and invoice
        ' number from the form, overwriting what the line insert wrote for Code and Name.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", " & "[Code] = @P0, " & "[Name] = @P1, " & "[SNumDoc] = @P2", " Where [NumDoc] = " & NumRec, SCode.Text, SName.Text, NumInv.Text)

        '******************************************************************************************
        Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        ' Each ACC_E Number linked to this invoice, read in Num order, is used as an ACC_D Number
        ' whose Audit is reset to False.
        For I = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(I).Item("Number").ToString)
        Next
        DS.Clear()
        '******************************************************************************************

        Majed()

        ' Cursor and title are restored only on success. The title shows the user and NumB, which
        ' is known only after a save.
        Me.Cursor = Cursors.Default
        Me.Text = "Sales Invoice / " & Users_UserName & " - " & NumB
        ' Exit Sub keeps a successful save from running into the error handler below.
        Exit Sub
SS_Save_Err:
        Me.Cursor = Cursors.Default
        ' The error text is shown and Ok is set to False. Ok is left unchanged on the success path
        ' above.
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

#End Region

#End Region

#Region "FrmSNE11 Control"


#End Region
End Class
