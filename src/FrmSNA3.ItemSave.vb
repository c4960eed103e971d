' Saves the form's stock document: the header goes to Stock_F and its lines go to Stock_G. Stock
' balances are posted through the Add_/Remove_ Balance and Gather routines. When NumRec already
' points at a saved record, the old lines' stock effects are reversed and the lines are deleted
' before anything is rewritten. Otherwise a new header row is allocated first. The grid rows are
' then written, DG1 and DG2 normally, or only DG3 when NoInv reads "تصحيح". Users_Check(11) picks
' both the grid column layout and which routine variant is called (plain or "11"). The header is
' updated last, then Majed is called, and any run-time error goes to a single handler.
Partial Public Class FrmSNA3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Concatenating with an empty string turns Nothing into "", and each single quote is then
    ''' doubled so the text can sit inside a quoted SQL literal. For example, ab'c becomes ab''c.
    ''' </summary>
    Private Function Sql_Text(ByVal Value As Object) As String
        Return CStr(Value & "").Replace("'", "''")
    End Function

    ''' <summary>
    ''' Writes are issued one at a time with no surrounding transaction. An error part-way leaves
    ''' whatever was already deleted, inserted or posted in place, and the handler only reports it.
    ''' </summary>
    Private Sub SS_Save()
        ' Any run-time error below skips every remaining step and resumes at SS_Save_Err.
        On Error GoTo SS_Save_Err
        ' Both variables are String. SS is reused for new Stock_V and Stock_W codes, then for the
        ' first line date, and finally for the posting-status text, so each use overwrites the
        ' last.
        Dim SS, SS1 As String
        ' Price is not reset per grid row. The gather branch and the DG2 loop each assign it
        ' before use, but its value otherwise carries over from the previous row.
        Dim Price As Double
        ' The wait cursor is restored on both the normal exit and the error path.
        Me.Cursor = Cursors.WaitCursor
        ' A positive NumRec means the record was saved before. Its old lines must be undone and
        ' removed before the grids are written again, or balances would be posted twice.
        If NumRec > 0 Then
            ' Loads the saved header and its lines. The lines are ordered by Num, so reversal
            ' follows the order in which they were numbered when saved.
            Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
            Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Num]", "Stock_G", DS)
            ' A saved header whose NoInv is "نموذج صنع" had no balance or gather postings on save
            ' (both are skipped for that text below), so nothing is reversed for it. Rows(0) is
            ' read as the header, so exactly one Stock_F row is expected for NumRec.
            If Not DS.Tables("Stock_F").Rows(0).Item("NoInv").ToString = "نموذج صنع" Then
                For i As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
                    ' An empty TypeE marks an ordinary item line. Lines written with TypeE 'X' by
                    ' the gather branch take the Remove_Gather path instead.
                    If DS.Tables("Stock_G").Rows(i).Item("TypeE").ToString = "" Then
                        ' With Users_Check(11) the lines carry a text Type. Otherwise they carry a
                        ' numeric Serial, so the "11" variants take Serial as a Double in that
                        ' argument position.
                        If Users_Check(11) Then
                            ' The first argument is the line's VAT column, which this procedure
                            ' fills with 0 for DG1, 1 for DG2 and 2 for DG3. It tells the reversal
                            ' which grid the line came from. Header values SolNet, SolOther, Send,
                            ' Money, SolM, Number and Pay are passed with every line.
                            Remove_Balance_Items(CByte(DS.Tables("Stock_G").Rows(i).Item("VAT").ToString), CDbl(DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString), CDbl(DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString), CBool(DS.Tables("Stock_F").Rows(0).Item("Send").ToString), DS.Tables("Stock_G").Rows(i).Item("Code").ToString, DS.Tables("Stock_G").Rows(i).Item("Stock").ToString, DS.Tables("Stock_G").Rows(i).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(i).Item("Color").ToString, DS.Tables("Stock_G").Rows(i).Item("Type").ToString, CDbl(DS.Tables("Stock_G").Rows(i).Item("Qty").ToString), CDbl(DS.Tables("Stock_G").Rows(i).Item("Total").ToString), DS.Tables("Stock_F").Rows(0).Item("Money").ToString, CDbl(DS.Tables("Stock_F").Rows(0).Item("SolM").ToString), CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                        Else
                            ' Same reversal as the plain variant, except the line's Serial is
                            ' converted with CDbl and passed where Type would go.
                            Remove_Balance_Items11(CByte(DS.Tables("Stock_G").Rows(i).Item("VAT").ToString), CDbl(DS.Tables("Stock_F").Rows(0).Item("SolNet").ToString), CDbl(DS.Tables("Stock_F").Rows(0).Item("SolOther").ToString), CBool(DS.Tables("Stock_F").Rows(0).Item("Send").ToString), DS.Tables("Stock_G").Rows(i).Item("Code").ToString, DS.Tables("Stock_G").Rows(i).Item("Stock").ToString, DS.Tables("Stock_G").Rows(i).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(i).Item("Color").ToString, CDbl(DS.Tables("Stock_G").Rows(i).Item("Serial").ToString), CDbl(DS.Tables("Stock_G").Rows(i).Item("Qty").ToString), CDbl(DS.Tables("Stock_G").Rows(i).Item("Total").ToString), DS.Tables("Stock_F").Rows(0).Item("Money").ToString, CDbl(DS.Tables("Stock_F").Rows(0).Item("SolM").ToString), CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                        End If
                    Else
                        If Users_Check(11) Then
                            ' Gather-component lines also pass their own Gather flag. Unlike the
                            ' balance reversal, no VAT, SolNet or SolOther is passed.
                            Remove_Gather_Items(CBool(DS.Tables("Stock_F").Rows(0).Item("Send").ToString), DS.Tables("Stock_G").Rows(i).Item("Code").ToString, DS.Tables("Stock_G").Rows(i).Item("Stock").ToString, DS.Tables("Stock_G").Rows(i).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(i).Item("Color").ToString, DS.Tables("Stock_G").Rows(i).Item("Type").ToString, CDbl(DS.Tables("Stock_G").Rows(i).Item("Qty").ToString), CDbl(DS.Tables("Stock_G").Rows(i).Item("Total").ToString), CBool(DS.Tables("Stock_G").Rows(i).Item("Gather").ToString), DS.Tables("Stock_F").Rows(0).Item("Money").ToString, CDbl(DS.Tables("Stock_F").Rows(0).Item("SolM").ToString), CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                        Else
                            ' The "11" layout passes the numeric Serial in place of Type,
                            ' mirroring the balance case above.
                            Remove_Gather_Items11(CBool(DS.Tables("Stock_F").Rows(0).Item("Send").ToString), DS.Tables("Stock_G").Rows(i).Item("Code").ToString, DS.Tables("Stock_G").Rows(i).Item("Stock").ToString, DS.Tables("Stock_G").Rows(i).Item("Mensure").ToString, DS.Tables("Stock_G").Rows(i).Item("Color").ToString, CDbl(DS.Tables("Stock_G").Rows(i).Item("Serial").ToString), CDbl(DS.Tables("Stock_G").Rows(i).Item("Qty").ToString), CDbl(DS.Tables("Stock_G").Rows(i).Item("Total").ToString), CBool(DS.Tables("Stock_G").Rows(i).Item("Gather").ToString), DS.Tables("Stock_F").Rows(0).Item("Money").ToString, CDbl(DS.Tables("Stock_F").Rows(0).Item("SolM").ToString), CInt(DS.Tables("Stock_F").Rows(0).Item("Number").ToString), DS.Tables("Stock_F").Rows(0).Item("Pay").ToString)
                        End If
                    End If
                Next
            End If
            ' Clears everything loaded so far so that the lookups below start from empty tables.
            DS.Clear()
            ' Old lines are deleted only after their effects have been reversed. The grids are
            ' then reinserted with fresh Num values.
            Data_Delete("Stock_G", " Where [Number] = " & NumRec)
            ' Removes Stock_D rows linked to this record, but only those with a non-empty CodeB
            ' and a non-zero NumInv.
            Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        End If
        ' For a new record, NumB is read for the current NoInv text, and an empty Stock_F row is
        ' created. Its Number becomes NumRec, which every insert and posting below is keyed on.
        If NumRec = 0 Then Read_NumB_Stock_F(NoInv.Text, NumB, "") : NumRec = Add_Rec_Empty(13, "Stock_F")
        ' NumP is the line number shared across grids. It is incremented once per Stock_G insert,
        ' including the extra gather line, so DG2 numbering continues after DG1.
        NumP = 1
        ' For "تصحيح" only DG3 is saved. For every other NoInv text, DG1 and then DG2 are saved.
        If NoInv.Text <> "تصحيح" Then
            With DG1
                For i = 0 To .RowCount - 1
                    ' Rows with an empty code in column 2 are skipped entirely and consume no
                    ' NumP.
                    If .Item(2, i).Value <> "" Then
                        ' Looks the item up by code. A found row is used through Rows(0) for
                        ' NumCode, NameA, Gather and, for DG3, NumType.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Text(.Item(2, i).Value) & "'", "Stock_A", DS)
                        ' For an unknown code, the item is created, together with its Stock_V
                        ' entry (named by column 0) and its Stock_W entry (named by column 1) when
                        ' those names are missing.
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            DS.Tables("Stock_A").Clear() : Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Sql_Text(.Item(0, i).Value) & "'", "Stock_V", DS)
                            ' When no Stock_V row has this name, a new code comes from
                            ' Read_SCode_Stock, an empty row is added, and that row is then filled
                            ' with the code and name.
                            If DS.Tables("Stock_V").Rows.Count = 0 Then SS = Read_SCode_Stock("Stock_V") : T_NumRec = Add_Rec_Empty(17, "Stock_V") : Data_UpDate("Stock_V", "[Code] = '" & SS & "', [Name] = '" & Sql_Text(.Item(0, i).Value) & "'", " Where [Number] = " & T_NumRec)
                            DS.Tables("Stock_V").Clear() : Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Sql_Text(.Item(1, i).Value) & "'", "Stock_W", DS)
                            ' The same create-if-missing step is applied to Stock_W using the
                            ' group name in column 1. When the name exists, its Code and Number
                            ' are read instead.
                            If DS.Tables("Stock_W").Rows.Count = 0 Then SS = Read_SCode_Stock("Stock_W") : T_NumRec = Add_Rec_Empty(17, "Stock_W") : Data_UpDate("Stock_W", "[Code] = '" & SS & "', [Name] = '" & Sql_Text(.Item(1, i).Value) & "'", " Where [Number] = " & T_NumRec) Else SS = DS.Tables("Stock_W").Rows(0).Item("Code").ToString : T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                            ' tNumInv receives the Number of the new empty Stock_A row, which the
                            ' update below fills.
                            DS.Tables("Stock_W").Clear() : tNumInv = Add_Rec_Empty(1, "Stock_A")
                            If Users_Check(11) Then
                                ' Users_Check(11) layout: Mensure is column 6, Color is column 7,
                                ' and Type1 comes from column 9. Money and RMoney come from the
                                ' current user settings.
                                Data_UpDate("Stock_A", "[Code] = '" & Sql_Text(.Item(2, i).Value) & "', " & "[NameA] = '" & Sql_Text(.Item(3, i).Value) & "', " & "[SGroup] = '" & Sql_Text(.Item(1, i).Value) & "', " & "[Mensure] = '" & Sql_Text(.Item(6, i).Value) & "', " & "[Color] = '" & Sql_Text(.Item(7, i).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Type1] = '" & Sql_Text(.Item(9, i).Value) & "', " & "[Serial1] = '" & Sql_Text(.Item(4, i).Value) & "'", " Where [Number] = " & tNumInv)
                            Else
                                ' Other layout: Mensure is column 5 and Color is column 6, and no
                                ' Type1 is written.
                                Data_UpDate("Stock_A", "[Code] = '" & Sql_Text(.Item(2, i).Value) & "', " & "[NameA] = '" & Sql_Text(.Item(3, i).Value) & "', " & "[SGroup] = '" & Sql_Text(.Item(1, i).Value) & "', " & "[Mensure] = '" & Sql_Text(.Item(5, i).Value) & "', " & "[Color] = '" & Sql_Text(.Item(6, i).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Serial1] = '" & Sql_Text(.Item(4, i).Value) & "'", " Where [Number] = " & tNumInv)
                            End If
                            ' Re-reads the item so that Rows(0) now refers to the newly created
                            ' Stock_A row for the steps below.
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Text(.Item(2, i).Value) & "'", "Stock_A", DS)
                        End If
                        ' A blank column 13 falls back to the document date. Otherwise the cell is
                        ' parsed with CDate. Either way the value is formatted with S_Date before
                        ' going into Date1.
                        If .Item(13, i).Value = "" Then
                            SS = Format(SDate.Value, S_Date)
                        Else
                            SS = Format(CDate(.Item(13, i).Value), S_Date)
                        End If
                        ' Column 14 feeds Date2 with the same fallback to SDate when blank.
                        If .Item(14, i).Value = "" Then
                            SS1 = Format(SDate.Value, S_Date)
                        Else
                            SS1 = Format(CDate(.Item(14, i).Value), S_Date)
                        End If
                        ' Unless the group cell is "*", the grid's name cell is overwritten with
                        ' the catalogue NameA, so the inserted Name matches Stock_A rather than
                        ' what was typed.
                        If .Item(1, i).Value <> "*" Then .Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        ' The Gather field text is converted to Boolean by And. Gathered items get
                        ' an extra component line, except under "نموذج صنع".
                        If DS.Tables("Stock_A").Rows(0).Item("Gather").ToString And Not NoInv.Text = "نموذج صنع" Then
                            If Users_Check(11) Then
                                ' The first call passes False and empty detail fields, with Price
                                ' as an argument. Price is then used as the amount to spread per
                                ' unit.
                                Add_Gather_Items(NumRec, Send, CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString), .Item(0, i).Value, "", "", "", Val(.Item(8, i).Value), False, Price, True, Users_Money, Users_SolM, SDate.Value, "صالحة")
                            Else
                                ' The "11" variant passes columns 7, 8 and 9 as numbers in place
                                ' of the text Mensure, Color and Type.
                                Add_Gather_Items11(NumRec, Send, CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString), .Item(0, i).Value, "", "", Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), False, Price, True, Users_Money, Users_SolM, SDate.Value, "صالحة")
                            End If
                            ' Turns Price into a unit price by dividing by the quantity cell
                            ' (column 8 with Users_Check(11), otherwise column 9) and rounding to
                            ' Users_Digits. For example, 150 over a quantity of 4 with 2 digits
                            ' gives 37.5. A zero quantity gives 0 instead of dividing.
                            If Val(.Item(8, i).Value) <> 0 And Users_Check(11) Then Price = Math.Round(Price / Val(.Item(8, i).Value), Users_Digits) Else If Val(.Item(9, i).Value) <> 0 And Not Users_Check(11) Then Price = Math.Round(Price / Val(.Item(9, i).Value), Users_Digits) Else Price = 0
                            If Users_Check(11) Then
                                ' Component line: TypeE 'X', Discount 0, VAT 0, UPrice = Price,
                                ' Total = round(qty × Price). For example, 4 × 37.5 = 150. Gather
                                ' is forced True. This line takes the current NumP.
                                Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(12, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "'" & ", '" & Sql_Text(.Item(7, i).Value) & "', '" & SS & "', '" & SS1 & "', '" & Sql_Text(.Item(9, i).Value) & "', 'X', 0, 0, " & Val(.Item(8, i).Value) & ", " & Price & ", " & Math.Round(Val(.Item(8, i).Value) * Price, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                            Else
                                ' In this layout, Serial stores Val(column 7), Type stores
                                ' Val(column 8), and the quantity comes from column 9.
                                Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Val(.Item(7, i).Value) & "'," & " '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(12, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "', '" & SS & "', '" & SS1 & "', '" & Val(.Item(8, i).Value) & "', 'X', 0, 0, " & Val(.Item(9, i).Value) & ", " & Price & ", " & Math.Round(Val(.Item(9, i).Value) * Price, Users_Digits) & ", 0, 0, " & Change_To_String(True))
                            End If
                            If Users_Check(11) Then
                                ' The second gather call passes True with the row's real Mensure,
                                ' Color and Type, and the per-unit Price just computed.
                                Add_Gather_Items(NumRec, Send, CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString), .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), True, Price, True, Users_Money, Users_SolM, SDate.Value, "صالحة")
                            Else
                                Add_Gather_Items11(NumRec, Send, CInt(DS.Tables("Stock_A").Rows(0).Item("Number").ToString), .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), True, Price, True, Users_Money, Users_SolM, SDate.Value, "صالحة")
                            End If
                            ' Advances NumP so that the item's own line below gets the next number
                            ' after its component line.
                            NumP += 1
                        End If
                        ' Under "نموذج صنع" no balance is posted, which matches the reversal being
                        ' skipped for such headers.
                        If Not NoInv.Text = "نموذج صنع" Then
                            If Users_Check(11) Then
                                ' The leading 0 and zero price mark a DG1 posting. DG2 passes 1
                                ' with its share price, and DG3 passes 2 with zero.
                                Add_Balance_Items(0, 0, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), Val(.Item(10, i).Value), Val(.Item(11, i).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "صالحة")
                            Else
                                ' In the "11" layout, columns 7 to 11 are all passed as numbers.
                                Add_Balance_Items11(0, 0, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), Val(.Item(10, i).Value), Val(.Item(11, i).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "صالحة")
                            End If
                        End If
                        If Users_Check(11) Then
                            ' Ordinary line: TypeE '' and VAT 0 (the DG1 marker read back on
                            ' reversal). Qty, UPrice and Total come from columns 8, 10 and 11, and
                            ' Gather copies the item's flag.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(12, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "'" & ", '" & Sql_Text(.Item(7, i).Value) & "', '" & SS & "', '" & SS1 & "', '" & Sql_Text(.Item(9, i).Value) & "', '', 0, 0, " & Val(.Item(8, i).Value) & ", " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                        Else
                            ' In this layout, Serial and Type are stored from Val of columns 7 and
                            ' 8, and Qty comes from column 9.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Val(.Item(7, i).Value) & "'," & " '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(12, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "', '" & SS & "', '" & SS1 & "', '" & Val(.Item(8, i).Value) & "', '', 0, 0, " & Val(.Item(9, i).Value) & ", " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                        End If
                        ' Clearing Stock_A here means the next row's lookup cannot leave this item
                        ' at Rows(0). NumP then moves past this line.
                        DS.Tables("Stock_A").Clear() : NumP += 1
                        ' When PassGo is set after this row's postings, a warning naming the row's
                        ' code and name is shown. Saving continues with the next row.
                        If PassGo And Not NoInv.Text = "نموذج صنع" Then Call MsgBox("كمية المادة " & .Item(2, i).Value & " - " & .Item(3, i).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                    End If
                Next
            End With
            ' DG2 rows follow the DG1 pattern without the gather branch. Each row also carries a
            ' share of SolOther.
            With DG2
                ' The row index restarts at 0, but NumP keeps counting from where DG1 stopped.
                For i = 0 To .RowCount - 1
                    If .Item(2, i).Value <> "" Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Text(.Item(2, i).Value) & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            DS.Tables("Stock_A").Clear() : Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Sql_Text(.Item(0, i).Value) & "'", "Stock_V", DS)
                            If DS.Tables("Stock_V").Rows.Count = 0 Then SS = Read_SCode_Stock("Stock_V") : T_NumRec = Add_Rec_Empty(17, "Stock_V") : Data_UpDate("Stock_V", "[Code] = '" & SS & "', [Name] = '" & Sql_Text(.Item(0, i).Value) & "'", " Where [Number] = " & T_NumRec)
                            DS.Tables("Stock_V").Clear() : Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Sql_Text(.Item(1, i).Value) & "'", "Stock_W", DS)
                            If DS.Tables("Stock_W").Rows.Count = 0 Then SS = Read_SCode_Stock("Stock_W") : T_NumRec = Add_Rec_Empty(17, "Stock_W") : Data_UpDate("Stock_W", "[Code] = '" & SS & "', [Name] = '" & Sql_Text(.Item(1, i).Value) & "'", " Where [Number] = " & T_NumRec) Else SS = DS.Tables("Stock_W").Rows(0).Item("Code").ToString : T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                            DS.Tables("Stock_W").Clear() : tNumInv = Add_Rec_Empty(1, "Stock_A")
                            If Users_Check(11) Then
                                Data_UpDate("Stock_A", "[Code] = '" & Sql_Text(.Item(2, i).Value) & "', " & "[NameA] = '" & Sql_Text(.Item(3, i).Value) & "', " & "[SGroup] = '" & Sql_Text(.Item(1, i).Value) & "', " & "[Mensure] = '" & Sql_Text(.Item(6, i).Value) & "', " & "[Color] = '" & Sql_Text(.Item(7, i).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Type1] = '" & Sql_Text(.Item(9, i).Value) & "', " & "[Serial1] = '" & Sql_Text(.Item(4, i).Value) & "'", " Where [Number] = " & tNumInv)
                            Else
                                Data_UpDate("Stock_A", "[Code] = '" & Sql_Text(.Item(2, i).Value) & "', " & "[NameA] = '" & Sql_Text(.Item(3, i).Value) & "', " & "[SGroup] = '" & Sql_Text(.Item(1, i).Value) & "', " & "[Mensure] = '" & Sql_Text(.Item(5, i).Value) & "', " & "[Color] = '" & Sql_Text(.Item(6, i).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Serial1] = '" & Sql_Text(.Item(4, i).Value) & "'", " Where [Number] = " & tNumInv)
                            End If
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Text(.Item(2, i).Value) & "'", "Stock_A", DS)
                        End If
                        If .Item(13, i).Value = "" Then
                            SS = Format(SDate.Value, S_Date)
                        Else
                            SS = Format(CDate(.Item(13, i).Value), S_Date)
                        End If
                        If .Item(14, i).Value = "" Then
                            SS1 = Format(SDate.Value, S_Date)
                        Else
                            SS1 = Format(CDate(.Item(14, i).Value), S_Date)
                        End If
                        ' Splits SolOther in proportion to each row's total: Price = round(column
                        ' 11 × SolOther ÷ Total2). For example, 200 × 30 ÷ 600 = 10. A zero Total2
                        ' gives 0 rather than dividing.
                        If Val(Total2.Text) <> 0 Then
                            Price = Math.Round((Val(.Item(11, i).Value) * (Val(SolOther.Text))) / Val(Total2.Text), Users_Digits)
                        Else
                            Price = 0
                        End If
                        ' As in DG1, the catalogue name replaces the typed one unless the group
                        ' cell is "*".
                        If .Item(1, i).Value <> "*" Then .Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Not NoInv.Text = "نموذج صنع" Then
                            If Users_Check(11) Then
                                ' The leading 1 marks a DG2 posting, and the row's share of
                                ' SolOther is passed as the price argument.
                                Add_Balance_Items(1, Price, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), Val(.Item(10, i).Value), Val(.Item(11, i).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "صالحة")
                            Else
                                Add_Balance_Items11(1, Price, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), Val(.Item(10, i).Value), Val(.Item(11, i).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "صالحة")
                            End If
                        End If
                        If Users_Check(11) Then
                            ' VAT 1 records the DG2 origin so that the reversal calls
                            ' Remove_Balance_Items with 1. The SolOther share itself is not stored
                            ' on the line.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(12, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "'" & ", '" & Sql_Text(.Item(7, i).Value) & "', '" & SS & "', '" & SS1 & "', '" & Sql_Text(.Item(9, i).Value) & "', '', 0, 1, " & Val(.Item(8, i).Value) & ", " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                        Else
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Val(.Item(7, i).Value) & "'," & " '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(12, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "', '" & SS & "', '" & SS1 & "', '" & Val(.Item(8, i).Value) & "', '', 0, 1, " & Val(.Item(9, i).Value) & ", " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                        End If
                        ' Same clearing and numbering step as in DG1.
                        DS.Tables("Stock_A").Clear() : NumP += 1
                        If PassGo And Not NoInv.Text = "نموذج صنع" Then Call MsgBox("كمية المادة " & .Item(2, i).Value & " - " & .Item(3, i).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                    End If
                Next
            End With
        Else
            ' Used only for "تصحيح". Its rows are posted whatever NoInv says, because no "نموذج
            ' صنع" check applies in this branch.
            With DG3
                For i = 0 To .RowCount - 1
                    If .Item(2, i).Value <> "" Then
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Text(.Item(2, i).Value) & "'", "Stock_A", DS)
                        If DS.Tables("Stock_A").Rows.Count = 0 Then
                            DS.Tables("Stock_A").Clear() : Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Sql_Text(.Item(0, i).Value) & "'", "Stock_V", DS)
                            If DS.Tables("Stock_V").Rows.Count = 0 Then SS = Read_SCode_Stock("Stock_V") : T_NumRec = Add_Rec_Empty(17, "Stock_V") : Data_UpDate("Stock_V", "[Code] = '" & SS & "', [Name] = '" & Sql_Text(.Item(0, i).Value) & "'", " Where [Number] = " & T_NumRec)
                            DS.Tables("Stock_V").Clear() : Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Sql_Text(.Item(1, i).Value) & "'", "Stock_W", DS)
                            If DS.Tables("Stock_W").Rows.Count = 0 Then SS = Read_SCode_Stock("Stock_W") : T_NumRec = Add_Rec_Empty(17, "Stock_W") : Data_UpDate("Stock_W", "[Code] = '" & SS & "', [Name] = '" & Sql_Text(.Item(1, i).Value) & "'", " Where [Number] = " & T_NumRec) Else SS = DS.Tables("Stock_W").Rows(0).Item("Code").ToString : T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                            DS.Tables("Stock_W").Clear() : tNumInv = Add_Rec_Empty(1, "Stock_A")
                            If Users_Check(11) Then
                                Data_UpDate("Stock_A", "[Code] = '" & Sql_Text(.Item(2, i).Value) & "', " & "[NameA] = '" & Sql_Text(.Item(3, i).Value) & "', " & "[SGroup] = '" & Sql_Text(.Item(1, i).Value) & "', " & "[Mensure] = '" & Sql_Text(.Item(6, i).Value) & "', " & "[Color] = '" & Sql_Text(.Item(7, i).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Type1] = '" & Sql_Text(.Item(9, i).Value) & "', " & "[Serial1] = '" & Sql_Text(.Item(4, i).Value) & "'", " Where [Number] = " & tNumInv)
                            Else
                                Data_UpDate("Stock_A", "[Code] = '" & Sql_Text(.Item(2, i).Value) & "', " & "[NameA] = '" & Sql_Text(.Item(3, i).Value) & "', " & "[SGroup] = '" & Sql_Text(.Item(1, i).Value) & "', " & "[Mensure] = '" & Sql_Text(.Item(5, i).Value) & "', " & "[Color] = '" & Sql_Text(.Item(6, i).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Serial1] = '" & Sql_Text(.Item(4, i).Value) & "'", " Where [Number] = " & tNumInv)
                            End If
                            Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Text(.Item(2, i).Value) & "'", "Stock_A", DS)
                        End If
                        If .Item(13, i).Value = "" Then
                            SS = Format(SDate.Value, S_Date)
                        Else
                            SS = Format(CDate(.Item(13, i).Value), S_Date)
                        End If
                        If .Item(14, i).Value = "" Then
                            SS1 = Format(SDate.Value, S_Date)
                        Else
                            SS1 = Format(CDate(.Item(14, i).Value), S_Date)
                        End If
                        If .Item(1, i).Value <> "*" Then .Item(3, i).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                        If Users_Check(11) Then
                            ' The leading 2 marks a DG3 posting, with no price share.
                            Add_Balance_Items(2, 0, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(6, i).Value, .Item(7, i).Value, .Item(9, i).Value, Val(.Item(8, i).Value), Val(.Item(10, i).Value), Val(.Item(11, i).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "صالحة")
                        Else
                            Add_Balance_Items11(2, 0, Send, .Item(2, i).Value, .Item(0, i).Value, .Item(5, i).Value, .Item(6, i).Value, Val(.Item(7, i).Value), Val(.Item(8, i).Value), Val(.Item(9, i).Value), Val(.Item(10, i).Value), Val(.Item(11, i).Value), Users_Money, Users_SolM, NumRec, SDate.Value, "صالحة")
                        End If
                        If Users_Check(11) Then
                            ' VAT 2 records the DG3 origin. In this layout TVAT takes the item's
                            ' NumType from Stock_A, while the other layout writes 0.
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(12, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "'" & ", '" & Sql_Text(.Item(7, i).Value) & "', '" & SS & "', '" & SS1 & "', '" & Sql_Text(.Item(9, i).Value) & "', '', 0, 2, " & Val(.Item(8, i).Value) & ", " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & ", " & DS.Tables("Stock_A").Rows(0).Item("NumType").ToString & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                        Else
                            Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & Sql_Text(.Item(0, i).Value) & "', '" & Sql_Text(.Item(1, i).Value) & "', " & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Text(.Item(2, i).Value) & "', '" & Sql_Text(.Item(3, i).Value) & "', '" & Val(.Item(7, i).Value) & "'," & " '" & Sql_Text(.Item(4, i).Value) & "', '" & Sql_Text(.Item(12, i).Value) & "', '" & Sql_Text(.Item(5, i).Value) & "', '" & Sql_Text(.Item(6, i).Value) & "', '" & SS & "', '" & SS1 & "', '" & Val(.Item(8, i).Value) & "', '', 0, 2, " & Val(.Item(9, i).Value) & ", " & Val(.Item(10, i).Value) & ", " & Val(.Item(11, i).Value) & ", 0, 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString))
                        End If
                        ' Same clearing and numbering step as in the other grids.
                        DS.Tables("Stock_A").Clear() : NumP += 1
                        ' This warning still checks "نموذج صنع", although this branch only runs
                        ' for "تصحيح".
                        If PassGo And Not NoInv.Text = "نموذج صنع" Then Call MsgBox("كمية المادة " & .Item(2, i).Value & " - " & .Item(3, i).Value & " سالبة", MsgBoxStyle.Exclamation, STitle)
                    End If
                Next
            End With
        End If
        ' SS now holds the posting-status text, written as SSend and, through To_English, as
        ' SSendE.
        If Send = True Then SS = "مرحل" Else SS = "غير مرحل"
        ' For "تصحيح" the stored header total is taken from Total3 instead of Total1.
        If NoInv.Text = "تصحيح" Then Total1.Text = Total3.Text
        ' The header is written last, so it reflects the lines just saved. CodeInv is fixed at 6,
        ' CPay at 0, and Pay matches the value passed to every posting. The last-change date is
        ' today's date, not SDate.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = " & 6 & ", [Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumInv] = '" & Sql_Text(NumInv.Text) & "', " & "[NoInv] = '" & Sql_Text(NoInv.Text) & "', " & "[NoInvE] = '" & Sql_Text(To_English(NoInv.Text)) & "', " & "[Total] = " & Val(Total1.Text) & ", " & "[SolNet] = " & Val(Total2.Text) & ", " & "[SolOther] = " & Val(SolOther.Text) & ", " & "[TSale] = '" & Sql_Text(TSale.Text) & "', " & "[TSaleE] = '" & Sql_Text(To_English(TSale.Text)) & "', " & "[Note] = '" & Sql_Text(Note.Text) & "', " & "[CPay] = " & 0 & ", " & "[Money] = '" & Sql_Text(Users_Money) & "', [SolM] = " & Users_SolM & ", " & "[Audit] = " & Change_To_String(Audit.Checked) & ", " & "[SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & SS & "', " & "[Pay] = 'صالحة', " & "[SSendE] = '" & To_English(SS) & "', [UserName] = '" & Users_UserName & "', [LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        ' Called only after the header and all lines have been written.
        Call Majed()
        Me.Cursor = Cursors.Default
        ' The title shows the current user and the NumB used for this save.
        Text = "تجميع وتفكيك المواد / " & Users_UserName & " - " & NumB
        ' Keeps the normal path from falling into the error handler.
        Exit Sub
SS_Save_Err:
        ' Restores the cursor set at entry, shows the error text, and sets Ok to False. Writes
        ' already made are not undone.
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
End Class
