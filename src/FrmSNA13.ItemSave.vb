Imports SALES.Module1
Imports SALES.Module2
Imports SALES.Module4
Imports SALES.Module7
Imports SALES.MdlConnection

Partial Public Class FrmSNA13
    Inherits Form

    ''' <summary>
    ''' Saves the whole document in one pass. It first recomputes SolPay from the call below and
    ''' creates the Stock_F and ACC_D header records if this is a new document. It then writes one
    ''' or more Stock_G lines per DG row with a code, and one ACC_E line per DG2 row with a code.
    ''' Finally it fills both headers, cross-linking them so Stock_F.NumRec = NumQ and ACC_D.NumInv
    ''' = NumRec.
    ''' </summary>
    Private Sub SS_Save()
        ' Any runtime error jumps to SS_Save_Err, which restores the cursor, shows the error text
        ' and sets Ok to False. Writes already issued before the error are left as they are; Ok is
        ' not set to True anywhere in this method.
        On Error GoTo SS_Save_Err
        Me.Cursor = Cursors.WaitCursor
        Dim Code1 As String = ""
        Dim Date1 As String = ""
        Dim Date2 As String = ""
        Dim ZRMoney As String = ""
        Dim ZMoney As String = ""
        Dim y, i As Integer
        Dim xx, HR As Double
        Dim QtyA As Double = 0.0#
        ' This call runs before the NumRec/NumQ checks below, so for a new document it receives
        ' zeros for NumRec, NumQ and ACC_D_NumB. Its return value replaces SolPay.Text.
        Me.SolPay.Text = RemoveItemsAndAccountsBalance(NumRec, NumQ, ACC_D_NumB, Val(SolPay.Text))

        ' SolD is added on top of that result. For example, a return of 500 with SolD of 20 gives
        ' SolPay 520.
        Me.SolPay.Text = Val(Me.SolPay.Text) + Val(SolD.Text)

        ' NumRec = 0 marks an unsaved document. A NumB is read and an empty Stock_F record is
        ' created, and the number it returns becomes NumRec. NumRec is the key for every Stock_G,
        ' Stock_D and Stock_F write below.
        If NumRec = 0 Then
            Read_NumB_Stock_F(NoInv, NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If

        ' The same pattern applies to the accounting header: the returned ACC_D record number
        ' becomes NumQ. NumQ is stored in each ACC_E line's [Number] and keys the final ACC_D
        ' update.
        If NumQ = 0 Then
            Read_NumB_ACC_D(NoInv, ACC_D_NumB, "")
            NumQ = Add_Rec_Empty(12, "ACC_D")
        End If

        ' QtyA collects the per-row xx values and is stored as Stock_F.SolRet. NumP numbers the
        ' Stock_G lines from 1.
        QtyA = 0.0#
        NumP = 1

        With DG
            ' Rows whose code cell (column 2) is empty are skipped entirely and consume no NumP
            ' value.
            For y = 0 To .RowCount - 1
                If .Item(2, y).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, y).Value), "'", "''") & "'", "Stock_A", DS)
                    ' When the item code is not in Stock_A, a new item is created on the fly. Its
                    ' Stock_V and Stock_W entries are made first, found by the names in columns 0
                    ' and 1 and each given a fresh code if missing. Then Stock_A is filled.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Replace(CStr(.Item(0, y).Value), "'", "''") & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            Code1 = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & Code1 & "', " &
                            "[Name] = '" & Replace(CStr(.Item(0, y).Value), "'", "''") & "'", " Where [Number] = " & T_NumRec)
                        End If

                        ' The Stock_V and Stock_W tables are emptied after each check, so the next
                        ' Rows.Count test for them sees only the next read.
                        DS.Tables("Stock_V").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Replace(CStr(.Item(1, y).Value), "'", "''") & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            Code1 = Read_SCode_Stock("Stock_W")

                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & Code1 & "', " &
                            "[Name] = '" & Replace(CStr(.Item(1, y).Value), "'", "''") & "'", " Where [Number] = " & T_NumRec)
                        Else
                            Code1 = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                        End If

                        DS.Tables("Stock_W").Clear()
                        ' tNumInv is the Number of the new empty Stock_A record, and the two
                        ' updates below fill exactly that record.
                        tNumInv = Add_Rec_Empty(1, "Stock_A")

                        ' Users_Check(11) picks one of two grid layouts, used consistently through
                        ' the rest of the loop. When True, Mensure, Color, quantity and type are
                        ' in columns 6, 7, 8 and 9. When False, Mensure and Color are in columns 5
                        ' and 6, quantity is in 9, and columns 7 and 8 hold extra numeric values.
                        If Users_Check(11) = True Then


                            Data_UpDate("Stock_A", _
                            "[Code] = '" & Replace(CStr(.Item(2, y).Value), "'", "''") & "', " & _
                            "[NameA] = '" & Replace(CStr(.Item(3, y).Value), "'", "''") & "', " & _
                            "[SGroup] = '" & Replace(CStr(.Item(1, y).Value), "'", "''") & "', " & _
                            "[Mensure] = '" & Replace(CStr(.Item(6, y).Value), "'", "''") & "', " & _
                            "[Color] = '" & Replace(CStr(.Item(7, y).Value), "'", "''") & "', " & _
                            "[Money] = '" & SMoney.Text & "', " & _
                            "[RMoney] = '" & RMoney.Text & "', " & _
                            "[Type1] = '" & Replace(CStr(.Item(9, y).Value), "'", "''") & "', " & _
                            "[Serial1] = '" & Replace(CStr(.Item(4, y).Value), "'", "''") & "'", " Where [Number] = " & tNumInv)
                        Else
                            ' This branch has no Type1 column, so the new item's Type1 is not
                            ' written here.
                            Data_UpDate("Stock_A", _
                            "[Code] = '" & Replace(CStr(.Item(2, y).Value), "'", "''") & "', " & _
                            "[NameA] = '" & Replace(CStr(.Item(3, y).Value), "'", "''") & "', " & _
                            "[SGroup] = '" & Replace(CStr(.Item(1, y).Value), "'", "''") & "', " & _
                            "[Mensure] = '" & Replace(CStr(.Item(5, y).Value), "'", "''") & "', " & _
                            "[Color] = '" & Replace(CStr(.Item(6, y).Value), "'", "''") & "', " & _
                            "[Money] = '" & SMoney.Text & "', " & _
                            "[RMoney] = '" & RMoney.Text & "', " & _
                            "[Serial1] = '" & Replace(CStr(.Item(4, y).Value), "'", "''") & "'", " Where [Number] = " & tNumInv)
                        End If
                        ' The newly created item is read back so the code below can take Rows(0)
                        ' of Stock_A, including its Number and Gather flag, the same way as for an
                        ' existing item.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Replace(CStr(.Item(2, y).Value), "'", "''") & "'", "Stock_A", DS)
                    End If

                    ' A blank Date1 or Date2 cell falls back to the document date SDate. Both are
                    ' formatted with S_Date before being written.
                    If .Item(16, y).Value = "" Then
                        Date1 = Format(SDate.Value, S_Date)
                    Else
                        Date1 = Format(CDate(.Item(16, y).Value), S_Date)
                    End If

                    If .Item(17, y).Value = "" Then
                        Date2 = Format(SDate.Value, S_Date)
                    Else
                        Date2 = Format(CDate(.Item(17, y).Value), S_Date)
                    End If

                    ' HR spreads the difference SolOther - SolH over the rows in proportion to
                    ' each row's column 13 amount against Total. For example, 200 × (50 - 10) /
                    ' 1000 = 8. A zero Total gives HR 0 instead of a division by zero.
                    If Val(Total.Text) <> 0.0# Then HR = Math.Round(Val(.Item(13, y).Value) * (Val(SolOther.Text) - Val(SolH.Text)) / Val(Total.Text), Users_Digits) Else HR = 0.0#

                    ' Unless column 1 is "*", the row's name cell is overwritten with the stored
                    ' Stock_A NameA, so the saved name always follows the item master.
                    If .Item(1, y).Value <> "*" Then .Item(3, y).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString

                    If CBool(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString) = True Then

                        If Users_Check(11) = True Then
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, y).Value, "", "", "", Val(.Item(8, y).Value), False, xx, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, y).Value, "", "", Val(.Item(7, y).Value), Val(.Item(8, y).Value), Val(.Item(9, y).Value), False, xx, True, SDate.Value, Pay.Text)
                        End If

                        ' This turns the total in xx into a unit price by dividing by the quantity
                        ' column of the active layout. For example, xx 120 with quantity 4 gives
                        ' 30. A zero or blank quantity (Val gives 0) sets xx to 0.
                        If Val(.Item(8, y).Value) <> 0.0# And Users_Check(11) = True Then xx = Math.Round(xx / Val(.Item(8, y).Value), Users_Digits) Else If Val(.Item(9, y).Value) <> 0.0# And Users_Check(11) = False Then xx = Math.Round(xx / Val(.Item(9, y).Value), Users_Digits) Else xx = 0.0#

                        If Users_Check(11) = True Then
                            ' The gather line stores Qty, UPrice = xx and Total = Round(Qty × xx);
                            ' with quantity 4 and price 30 that is 120. Discount, VAT, TVAT and
                            ' SolRet are 0 and Gather is True.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], " &
                            "[Code], [Name], [Serial], [BarCode], [Note], " &
                            "[Mensure], " &
                            "[Color], [Date1], " &
                            "[Date2], [Type], " &
                            "[TypeE], " &
                            "[Discount], [VAT], " &
                            "[Qty], [UPrice], " &
                            "[Total], [TVAT], " &
                            "[SolRet], [Gather]", _
                                          NumRec & ", " & NumP & ", '" & Replace(CStr(.Item(0, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(1, y).Value), "'", "''") & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", " &
                                          "'" & Replace(CStr(.Item(2, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(3, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(5, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(4, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(15, y).Value), "'", "''") & "', " &
                                          "'" & Replace(CStr(.Item(6, y).Value), "'", "''") & "'" & ", " & "'" & Replace(CStr(.Item(7, y).Value), "'", "''") & "', '" & Date1 & "', '" & Date2 & "', '" & Replace(CStr(.Item(9, y).Value), "'", "''") & "', 'X', " &
                                          "0, 0, " & Val(.Item(8, y).Value) & ", " & xx & ", " & Math.Round(Val(.Item(8, y).Value) * xx, Users_Digits) & ", " &
                                          "0, 0, " & Change_To_String(True)
                            )
                        Else
                            ' In the second layout, the numeric values of columns 7 and 8 go into
                            ' the Serial and Type fields. Columns 5 and 6 supply Mensure and
                            ' Color, and the quantity is taken from column 9.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], " &
                                            "[Code], [Name], [Serial], [BarCode], [Note], " &
                                            "[Mensure], " &
                                            "[Color], [Date1], " &
                                            "[Date2], [Type], " &
                                            "[TypeE], " &
                                            "[Discount], [VAT], " &
                                            "[Qty], [UPrice], " &
                                            "[Total], [TVAT], " &
                                            "[SolRet], [Gather]", _
                                                          NumRec & ", " & NumP & ", '" & Replace(CStr(.Item(0, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(1, y).Value), "'", "''") & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", " &
                                                          "'" & Replace(CStr(.Item(2, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(3, y).Value), "'", "''") & "', '" & Val(.Item(7, y).Value) & "'," & " '" & Replace(CStr(.Item(4, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(15, y).Value), "'", "''") & "', " &
                                                          "'" & Replace(CStr(.Item(5, y).Value), "'", "''") & "', " & "'" & Replace(CStr(.Item(6, y).Value), "'", "''") & "', '" & Date1 & "', '" & Date2 & "', '" & Val(.Item(8, y).Value) & "', 'X', " &
                                                          "0, 0, " & Val(.Item(9, y).Value) & ", " & xx & ", " & Math.Round(Val(.Item(9, y).Value) * xx, Users_Digits) & ", " &
                                                          "0, 0, " & Change_To_String(True)
                            )
                        End If
                        If Users_Check(11) = True Then
                            Add_Items_Gather(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, y).Value, .Item(6, y).Value, .Item(7, y).Value, .Item(9, y).Value, Val(.Item(8, y).Value), True, xx, True, SDate.Value, Pay.Text)
                        Else
                            Add_Items_Gather11(NumRec, NoInv, SMoney.Text, Val(SolM.Text), Send, DS.Tables("Stock_A").Rows(0).Item("Number").ToString, .Item(0, y).Value, .Item(5, y).Value, .Item(6, y).Value, Val(.Item(7, y).Value), Val(.Item(8, y).Value), Val(.Item(9, y).Value), True, xx, True, SDate.Value, Pay.Text)
                        End If

                        NumP = NumP + 1
                    End If
                    ' xx is passed into Add_Items_Balance together with HR, and the value xx holds
                    ' afterwards is added to QtyA. It is also written as this line's SolRet.
                    If Users_Check(11) = True Then
                        Add_Items_Balance(NoInv, SMoney.Text, SolM.Text, HR, Send, .Item(2, y).Value, .Item(0, y).Value, .Item(6, y).Value, .Item(7, y).Value, .Item(9, y).Value, Val(.Item(8, y).Value), Val(.Item(12, y).Value), Val(.Item(13, y).Value), xx, NumRec, SDate.Value, Pay.Text)
                        QtyA = Math.Round(QtyA + xx, Users_Digits)

                        ' This is the normal item line. Discount, VAT, unit price, total and TVAT
                        ' come straight from columns 10–14, and Gather copies the item's Stock_A
                        ' flag.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], " &
                        "[Code], [Name], [Serial], [BarCode], [Note], " &
                        "[Mensure], " &
                        "[Color], [Date1], " &
                        "[Date2], [Type], " &
                        "[TypeE], " &
                        "[Discount], [VAT], " &
                        "[Qty], [UPrice], " &
                        "[Total], [TVAT], " &
                        "[SolRet], [Gather]", _
                         NumRec & ", " & NumP & ", '" & Replace(CStr(.Item(0, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(1, y).Value), "'", "''") & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", " &
                         "'" & Replace(CStr(.Item(2, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(3, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(5, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(4, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(15, y).Value), "'", "''") & "', " &
                         "'" & Replace(CStr(.Item(6, y).Value), "'", "''") & "'" & ", " &
                         "'" & Replace(CStr(.Item(7, y).Value), "'", "''") & "', '" & Date1 & "', '" & Date2 & "', '" & Replace(CStr(.Item(9, y).Value), "'", "''") & "', " &
                         "'', " & Val(.Item(10, y).Value) & ", " & Val(.Item(11, y).Value) & "," & " " & Val(.Item(8, y).Value) & ", " & Val(.Item(12, y).Value) & ", " &
                         Val(.Item(13, y).Value) & ", " & Val(.Item(14, y).Value) & ", " & xx & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                        )

                        ' A price record in Stock_D is written only when the row's unit price
                        ' (column 12) is non-zero. It pairs the document's SCode with the item
                        ' code, date and currency.
                        If Val(.Item(12, y).Value) <> 0.0# Then
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], " &
                            "[UPrice], " &
                            "[Money], [SolM], " &
                            "[Type]", _
                                  NumRec & ", '" & Replace(SCode.Text, "'", "''") & "', '" & Replace(CStr(.Item(2, y).Value), "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " &
                                  Val(.Item(12, y).Value) & ", '" & Replace(SMoney.Text, "'", "''") & "', " & Val(SolM.Text) & ", '" & Replace(CStr(.Item(9, y).Value), "'", "''") & "'"
                            )
                        End If
                    Else
                        ' Unlike the first layout, the Stock_D Type below comes from the item's
                        ' Stock_A Type1, because column 9 holds the quantity in this layout.
                        Add_Items_Balance11(NoInv, SMoney.Text, SolM.Text, HR, Send, .Item(2, y).Value, .Item(0, y).Value, .Item(5, y).Value, .Item(6, y).Value, Val(.Item(7, y).Value), Val(.Item(8, y).Value), Val(.Item(9, y).Value), Val(.Item(12, y).Value), Val(.Item(13, y).Value), xx, NumRec, SDate.Value, Pay.Text)
                        QtyA = Math.Round(QtyA + xx, Users_Digits)

                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], " &
                        "[Code], [Name], [Serial], [BarCode], [Note], " &
                        "[Mensure], " &
                        "[Color], [Date1], " &
                        "[Date2], [Type], " &
                        "[TypeE], " &
                        "[Discount], [VAT], " &
                        "[Qty], [UPrice], " &
                        "[Total], [TVAT], " &
                        "[SolRet], [Gather]", _
                         NumRec & ", " & NumP & ", '" & Replace(CStr(.Item(0, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(1, y).Value), "'", "''") & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", " &
                         "'" & Replace(CStr(.Item(2, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(3, y).Value), "'", "''") & "', '" & Val(.Item(7, y).Value) & "'," & " '" & Replace(CStr(.Item(4, y).Value), "'", "''") & "', '" & Replace(CStr(.Item(15, y).Value), "'", "''") & "', " &
                         "'" & Replace(CStr(.Item(5, y).Value), "'", "''") & "', " & "'" & Replace(CStr(.Item(6, y).Value), "'", "''") & "', '" & Date1 & "', '" & Date2 & "', '" & Val(.Item(8, y).Value) & "', " &
                         "'', " & Val(.Item(10, y).Value) & ", " & Val(.Item(11, y).Value) & ", " & Val(.Item(9, y).Value) & ", " & Val(.Item(12, y).Value) & ", " &
                         Val(.Item(13, y).Value) & ", " & Val(.Item(14, y).Value) & ", " & xx & ", " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString)
                        )

                        If Val(.Item(12, y).Value) <> 0.0# Then
                            Data_Insert("Stock_D", "[NumInv], [CodeA], [CodeB], [Date], " &
                            "[UPrice], " &
                            "[Money], [SolM], " &
                            "[Type]", _
                                  NumRec & ", '" & Replace(SCode.Text, "'", "''") & "', '" & Replace(CStr(.Item(2, y).Value), "'", "''") & "', '" & Format(SDate.Value, S_Date) & "', " &
                                  Val(.Item(12, y).Value) & ", '" & Replace(SMoney.Text, "'", "''") & "', " & Val(SolM.Text) & ", '" & Replace(DS.Tables("Stock_A").Rows(0).Item("Type1").ToString, "'", "''") & "'"
                            )
                        End If
                    End If
                    ' Stock_A is cleared after every row, so the Rows(0) read for the next row
                    ' belongs to that row's item alone.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1

                    ' When PassGo is True at this point, a warning naming the row's code and name
                    ' is shown. The save continues with the next row.
                    If PassGo = True Then MsgBox("كمية المادة " & .Item(2, y).Value & " - " & .Item(3, y).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                End If
            Next
        End With

        ' j numbers the ACC_E lines of this document from 1, in DG2 row order.
        j = 1

        With DG2
            For z = 0 To .RowCount - 1
                If .Item(2, z).Value <> "" Then

                    Read_To_DataSet("SELECT * FROM [ACC_A] Where [Code] = '" & Replace(CStr(.Item(2, z).Value), "'", "''") & "'", "ACC_A", DS)

                    If DS.Tables("ACC_A").Rows.Count > 0 Then
                        ' Column 11 receives the account's ACC_A Number, or 0 when the code is not
                        ' found. That value is stored as the ACC_E NumCode.
                        .Item(11, z).Value = DS.Tables("ACC_A").Rows(0).Item("Number").ToString
                    Else
                        .Item(11, z).Value = 0
                    End If

                    ' Column 9 becomes NumRec when column 5 has text and 0 when it is blank. It is
                    ' written as the line's NumInv, so only lines with a column 5 value point at
                    ' this Stock_F record.
                    If Trim(.Item(5, z).Value) = "" Then .Item(9, z).Value = 0 Else .Item(9, z).Value = NumRec

                    ' A line with no currency, or the document's own currency, uses the header
                    ' amount SolM, SMoney and RMoney. RMoney is also written back into column 8.
                    ' Otherwise the line's own columns 7, 6 and 8 are used, and CDbl raises an
                    ' error that goes to SS_Save_Err if column 7 is not numeric.
                    If .Item(6, z).Value = "" Or .Item(6, z).Value = SMoney.Text Then
                        xx = SolM.Text
                        ZMoney = SMoney.Text
                        ZRMoney = RMoney.Text
                        .Item(8, z).Value = ZRMoney
                    Else
                        xx = CDbl(.Item(7, z).Value)
                        ZMoney = CStr(.Item(6, z).Value)
                        ZRMoney = CStr(.Item(8, z).Value)
                    End If

                    ' A missing RMoney is looked up in ACC_Y by the currency name. If no ACC_Y row
                    ' matches, it stays empty.
                    If ZRMoney = "" Then
                        Read_To_DataSet("SELECT * FROM [ACC_Y] Where [Money] = '" & ZMoney & "'", "ACC_Y", DS)
                        If DS.Tables("ACC_Y").Rows.Count > 0 Then ZRMoney = DS.Tables("ACC_Y").Rows(0).Item("RMoney").ToString
                    End If

                    ' Maden and Daen come from columns 0 and 1, with Val turning blanks into 0.
                    ' SNumInv comes from column 10, SNumDoc from column 5, and NumDoc is written
                    ' as 0.
                    Data_Insert("ACC_E", "[Number], [Num], " &
                    "[Money], [RMoney], " &
                    "[SolM], [NumCode], " &
                    "[Code], [Name], " &
                    "[Maden], [Daen], [Note], " &
                    "[Abeer], [SNumInv], " &
                    "[NumInv], [SNumDoc], " &
                    "[NumDoc], [Type], " &
                    "[NCustomer], [CCode], " &
                    "[Customer], [Date]", _
                  NumQ & ", " & j & ", '" & ZMoney & "', '" & ZRMoney & "', " & xx & ", " & Val(.Item(11, z).Value) & ", '" & Replace(CStr(.Item(2, z).Value), "'", "''") & "', " &
                  "'" & Replace(CStr(.Item(3, z).Value), "'", "''") & "', " & Val(.Item(0, z).Value) & ", " & Val(.Item(1, z).Value) & ", '" & Replace(CStr(.Item(4, z).Value), "'", "''") & "', " &
                  Change_To_String(False) & ", 'فواتير مواد', " & Val(.Item(10, z).Value) & ", '" & Replace(CStr(.Item(5, z).Value), "'", "''") & "', " &
                  Val(.Item(9, z).Value) & ", 0, 0, '', '', '" & Format(SDate.Value, S_Date) & "'"
                    )
                    ' For a posted document, Make_HR is called with the debit if it is non-zero,
                    ' otherwise with the credit, and the True/False argument tells which side. A
                    ' negative result only shows a warning naming the account and does not stop
                    ' the save.
                    If Send = True Then
                        If Val(.Item(0, z).Value) <> 0.0# Then
                            If Make_HR(Val(.Item(0, z).Value), xx, ZMoney, True, .Item(2, z).Value, NumQ, SDate.Value) < 0.0# Then
                                MsgBox("تجاوز الحساب " & .Item(2, z).Value & " - " & .Item(3, z).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        Else
                            If Make_HR(Val(.Item(1, z).Value), xx, ZMoney, False, .Item(2, z).Value, NumQ, SDate.Value) < 0.0# Then
                                MsgBox("تجاوز الحساب " & .Item(2, z).Value & " - " & .Item(3, z).Value & " اعتماده المخصص", MsgBoxStyle.Exclamation, STitle)
                            End If
                        End If
                    End If
                    j = j + 1
                    ' Every table held in DS is emptied here, including Stock_A and Stock_V from
                    ' the item loop, before the next account row reads ACC_A.
                    DS.Clear()
                End If
            Next
        End With

        Dim TSend As String = ""
        Dim t2 As String

        ' t2 is the posted or unposted status text stored in SSend, and its To_English form goes
        ' to SSendE on both headers.
        If Send = True Then
            t2 = "مرحل"
        Else
            t2 = "غير مرحل"
        End If

        ' NumInv.Text and Note.Text are passed after the where clause, in the same order as the
        ' @P0 and @P1 placeholders. The same pattern is used in the two updates that follow.
        ' NumInv links this ACC_D header to the Stock_F record NumRec.
        Data_UpDate("ACC_D", "[NumB] = " & ACC_D_NumB & ", " &
        "[Code] = 7, " &
        "[Date] = '" & Format(SDate.Value, S_Date) & "', " &
        "[NumRec] = @P0, " &
        "[NumInv] = " & NumRec & ", " &
        "[NoInv] = '" & NoInv & "', " &
        "[NoInvE] = '" & To_English(NoInv) & "', " &
        "[Maden] = " & Maden & ", " &
        "[Daen] = " & Daen & ", " &
        "[Betwen] = " & Betwen & ", " &
        "[Money] = '" & SMoney.Text & "', " &
        "[RMoney] = '" & RMoney.Text & "', " &
        "[SolM] = " & Val(Me.SolM.Text) & ", " &
        "[Note] = @P1, " &
        "[Audit] = " & Change_To_String(False) & ", " &
        "[SP] = " & Change_To_String(SP.Checked) & ", " &
        "[Send] = " & Change_To_String(Send) & ", " &
        "[SSend] = '" & t2 & "', " &
        "[SSendE] = '" & To_English(t2) & "', " &
        "[UserName] = '" & Users_UserName & "', " &
        "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumQ, NumInv.Text, Me.Note.Text)


        ' Header totals are taken from the form fields through Val, so blank fields are stored as
        ' 0. SolRet is the QtyA accumulated over the item rows, and NumRec points back to the
        ' ACC_D record NumQ.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", " &
        "[CodeInv] = 2, " &
        "[Date] = '" & Format(SDate.Value, S_Date) & "', " &
        "[NumInv] = @P0, " &
        "[NumOrder] = @P1, " &
        "[NumRec] = " & NumQ & ", " &
        "[CPay] = 0, " &
        "[NoInv] = '" & NoInv & "', " &
        "[NoInvE] = '" & To_English(NoInv) & "', " &
        "[Total] = " & Val(Total.Text) & ", " &
        "[SolNet] = " & Val(SolNet.Text) & ", " &
        "[SolH] = " & Val(SolH.Text) & ", " &
        "[SolOther] = " & Val(SolOther.Text) & ", " &
        "[SolD] = " & Val(SolD.Text) & ", " &
        "[SolPay] = " & Val(SolPay.Text) & ", " &
        "[SolRet] = " & QtyA & ", " &
        "[MVAT] = " & MVAT & ", " &
        "[Discount] = " & Val(Discount.Text) & ", " &
        "[Money] = '" & SMoney.Text & "', " &
        "[RMoney] = '" & RMoney.Text & "', " &
        "[SolM] = " & Val(SolM.Text) & ", " &
        "[NumCode] = " & NumCode & ", " &
        "[Code] = @P2, " &
        "[Name] = '" & Replace(SName.Text, "'", "''") & "', " &
         "[NCustomer] = " & NCustomer & ", " &
        "[CCode] = '" & Replace(CCode.Text, "'", "''") & "', " &
        "[Customer] = '" & Replace(Customer.Text, "'", "''") & "', " &
        "[TSale] = '" & Replace(TSale.Text, "'", "''") & "', " &
        "[TSaleE] = '" & Replace(To_English(TSale.Text), "'", "''") & "', " &
        "[Pay] = '" & Replace(Pay.Text, "'", "''") & "', " &
        "[TPay] = '" & Replace(TPay.Text, "'", "''") & "', " &
        "[TPayE] = '" & Replace(To_English(TPay.Text), "'", "''") & "', " &
        "[PayTime] = " & Val(PayTime.Text) & ", " &
        "[Note] = '" & Replace(Note.Text, "'", "''") & "', " &
        "[SalesMan] = '" & Replace(SalesMan.Text, "'", "''") & "', " &
        "[Audit] = " & Change_To_String(Audit.Checked) & ", " &
        "[SP] = " & Change_To_String(SP.Checked) & ", " &
        "[Send] = " & Change_To_String(Send) & ", " &
        "[SSend] = '" & t2 & "', " &
        TSend &
        "[SSendE] = '" & To_English(t2) & "', " &
        "[UserName] = '" & Users_UserName & "', " &
        "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec, NumInv.Text, NumOrder.Text, SCode.Text)


        ' Every ACC_E line whose NumDoc equals this document's NumRec gets the current NumCode,
        ' SCode, name and NumInv text. The lines inserted above have NumDoc 0, so this update does
        ' not match them.
        Data_UpDate("ACC_E", "[NumCode] = " & NumCode & ", " &
        "[Code] = @P0, " &
        "[Name] = '" & Replace(SName.Text, "'", "''") & "', " &
        "[SNumDoc] = @P1", " Where [NumDoc] = " & NumRec, SCode.Text, NumInv.Text)

        ' ACC_E.[Number] holds an ACC_D record number, as the inserts above show by storing NumQ
        ' there. Each ACC_E line tied to this document therefore resets Audit to False on its
        ' ACC_D header. The rows are visited in Num order.
        Read_To_DataSet("SELECT [Number] FROM [ACC_E] Where [NumDoc] = " & NumRec & " Order By [Num]", "ACC_E", DS)
        For i = 0 To DS.Tables("ACC_E").Rows.Count - 1
            Data_UpDate("ACC_D", "[Audit] = " & Change_To_String(False), " Where [Number] = " & DS.Tables("ACC_E").Rows(i).Item("Number").ToString)
        Next
        DS.Clear()

        Majed()
        Me.Cursor = Cursors.Default
        Me.Text = "مذكرة إخراج وتسليم مواد / " & MdlConnection.Users_UserName & " - " & NumB
        ' Exit Sub keeps a successful save from running on into the error handler below.
        Exit Sub
' The handler only restores the cursor, shows the error and sets Ok to False; the error is not
' raised again to the caller.
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
End Class
