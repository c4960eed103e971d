Imports System.Data.OleDb
Partial Public Class FrmSNA16
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rewrites the whole order on every save. The existing lines are deleted, a header record is
    ''' created if the order is new, each grid row with a code is inserted again as a numbered line,
    ''' and the header is filled from the form last. If any step raises an error, control jumps to
    ''' the handler, which sets Ok to False for S_Save to read.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Cursor = Cursors.WaitCursor
        Dim Snumd, Snumd1 As String
        Dim N As Integer
        Snumd = ""
        Snumd1 = ""
        NumP = 1
        ' Old lines are removed first so that the insert loop below rebuilds them without
        ' duplicates. For a new order NumRec is still 0 at this point.
        Data_Delete("Stock_G", " Where [Number] = " & NumRec)
        ' Only linked Stock_D rows with a non-empty CodeB and a non-zero NumInv are cleared.
        Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        ' A zero NumRec means the order was never saved. An empty Stock_F row is created and its
        ' number becomes NumRec, and the header update at the end fills that row in.
        If NumRec = 0 Then
            Read_NumB_Stock_F("4", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        With DG
            For N = 0 To .RowCount - 1
                ' Rows with an empty column 2 (item code) are ignored entirely.
                If .Item(2, N).Value <> "" Then
                    ' An unknown code creates a new Stock_A item on the fly. Before that, Stock_V
                    ' and Stock_W entries matching columns 0 and 1 are created if no row with that
                    ' Name exists.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Str(.Item(2, N).Value) & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Sql_Str(.Item(0, N).Value) & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            ' New lookup rows are made in two steps: an empty row is added, then
                            ' its Code and Name are written by the returned Number.
                            Snumd = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & Snumd & "', [Name] = '" & Sql_Str(.Item(0, N).Value) & "'", " Where [Number] = " & T_NumRec)
                        End If
                        DS.Tables("Stock_V").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Sql_Str(.Item(1, N).Value) & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            Snumd = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & Snumd & "', [Name] = '" & Sql_Str(.Item(1, N).Value) & "'", " Where [Number] = " & T_NumRec)
                        Else
                            Snumd = DS.Tables("Stock_W").Rows(0).Item("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0).Item("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()
                        ' tNumInv holds the Number of the blank Stock_A row that the next update
                        ' fills in.
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        ' Users_Check(11) selects the grid layout. When it is set, Mensure and
                        ' Color come from columns 6 and 7 and Type1 from column 9. Otherwise they
                        ' come from columns 5 and 6 and Type1 is not written.
                        If Users_Check(11) = True Then
                            Data_UpDate("Stock_A", "[Code] = '" & Sql_Str(.Item(2, N).Value) & "', " _
                            & "[NameA] = '" & Sql_Str(.Item(3, N).Value) & "', " _
                            & "[SGroup] = '" & Sql_Str(.Item(1, N).Value) & "', " _
                            & "[Mensure] = '" & Sql_Str(.Item(6, N).Value) & "', " _
                            & "[Color] = '" & Sql_Str(.Item(7, N).Value) & "', " _
                            & "[Money] = '" & SMoney.Text & "', " _
                            & "[RMoney] = '" & RMoney.Text & "', " _
                            & "[Type1] = '" & Sql_Str(.Item(9, N).Value) & "', " _
                            & "[Serial1] = '" & Sql_Str(.Item(4, N).Value) & "'", " Where [Number] = " & tNumInv)
                        Else
                            Data_UpDate("Stock_A", "[Code] = '" & Sql_Str(.Item(2, N).Value) & "', " _
                            & "[NameA] = '" & Sql_Str(.Item(3, N).Value) & "', " _
                            & "[SGroup] = '" & Sql_Str(.Item(1, N).Value) & "', " _
                            & "[Mensure] = '" & Sql_Str(.Item(5, N).Value) & "', " _
                            & "[Color] = '" & Sql_Str(.Item(6, N).Value) & "', " _
                            & "[Money] = '" & SMoney.Text & "', " _
                            & "[RMoney] = '" & RMoney.Text & "', " _
                            & "[Serial1] = '" & Sql_Str(.Item(4, N).Value) & "'", " Where [Number] = " & tNumInv)
                        End If
                        ' The new item is re-read so that the code below finds it as Rows(0) of
                        ' Stock_A.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Str(.Item(2, N).Value) & "'", "Stock_A", DS)
                    End If
                    ' Date1 and Date2 come from columns 16 and 17. A blank cell falls back to the
                    ' order date, and both are formatted with S_Date.
                    If .Item(16, N).Value = "" Then Snumd = Format(SDate.Value, S_Date) Else Snumd = Format(CDate(.Item(16, N).Value), S_Date)
                    If .Item(17, N).Value = "" Then Snumd1 = Format(SDate.Value, S_Date) Else Snumd1 = Format(CDate(.Item(17, N).Value), S_Date)
                    ' Unless column 1 is "*", the name the user typed is replaced by the catalogue
                    ' NameA, and that name is what gets saved.
                    If .Item(1, N).Value <> "*" Then .Item(3, N).Value = DS.Tables("Stock_A").Rows(0).Item("NameA").ToString
                    If Users_Check(11) = True Then
                        ' In this layout the quantity comes from column 8, as in Sum_Qty and
                        ' SumNumbers, and Type from column 9. Number links the line to the header,
                        ' and NumCode links it to the Stock_A item. Numeric cells go through Val,
                        ' so non-numeric text is saved as 0.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " & _
                                            "[NumCode], [Code], [Name], [Serial], " _
                                            & "[BarCode], [Note], [Mensure], [Color], " _
                                            & "[Date1], [Date2], [Type], [TypeE], " _
                                            & "[Discount], [VAT], [Qty], [UPrice], " _
                                            & "[Total], [TVAT], [SolRet], [Gather]", _
                                            NumRec & ", " & NumP & ", '" & Sql_Str(.Item(0, N).Value) & "', '" & Sql_Str(.Item(1, N).Value) & "', " _
                                            & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Str(.Item(2, N).Value) & "', '" & Sql_Str(.Item(3, N).Value) & "', '" & Sql_Str(.Item(5, N).Value) & "', '" _
                                            & Sql_Str(.Item(4, N).Value) & "', '" & Sql_Str(.Item(15, N).Value) & "', '" & Sql_Str(.Item(6, N).Value) & "', '" _
                                            & Sql_Str(.Item(7, N).Value) & "', '" & Snumd & "', '" & Snumd1 & "', '" & Sql_Str(.Item(9, N).Value) & "', '', " _
                                            & Val(.Item(10, N).Value) & ", " & Val(.Item(11, N).Value) & "," & " " & Val(.Item(8, N).Value) & ", " _
                                            & Val(.Item(12, N).Value) & ", " & Val(.Item(13, N).Value) & ", " _
                                            & Val(.Item(14, N).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString) & "")
                    Else
                        ' In the other layout the quantity comes from column 9. Serial and Type
                        ' take Val of columns 7 and 8, and Mensure and Color come from columns 5
                        ' and 6.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " & _
                                            "[NumCode], [Code], [Name], [Serial], " _
                                            & "[BarCode], [Note], [Mensure], [Color], " _
                                            & "[Date1], [Date2], [Type], [TypeE], " _
                                            & "[Discount], [VAT], [Qty], [UPrice], " _
                                            & "[Total], [TVAT], [SolRet], [Gather]", _
                                            NumRec & ", " & NumP & ", '" & Sql_Str(.Item(0, N).Value) & "', '" & Sql_Str(.Item(1, N).Value) & "', " _
                                            & DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", '" & Sql_Str(.Item(2, N).Value) & "', '" _
                                            & Sql_Str(.Item(3, N).Value) & "', '" & Val(.Item(7, N).Value) & "'," & " '" & Sql_Str(.Item(4, N).Value) & "', '" _
                                            & Sql_Str(.Item(15, N).Value) & "', '" & Sql_Str(.Item(5, N).Value) & "', '" & Sql_Str(.Item(6, N).Value) & "', '" _
                                            & Snumd & "', '" & Snumd1 & "', '" & Val(.Item(8, N).Value) & "', '', " _
                                            & Val(.Item(10, N).Value) & ", " & Val(.Item(11, N).Value) & ", " & Val(.Item(9, N).Value) & ", " _
                                            & Val(.Item(12, N).Value) & ", " & Val(.Item(13, N).Value) & ", " _
                                            & Val(.Item(14, N).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0).Item("Gather").ToString) & "")
                    End If
                    ' Stock_C is maintained only for the order type named in NoInv here, and only
                    ' for rows with a value in column 4.
                    If NoInv = "عرض شراء" And .Item(4, N).Value <> "" Then
                        ' Stock_C rows are keyed by column 4 (stored as Color), the item code, and
                        ' the supplier code SCode (stored as Mensure).
                        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Sql_Str(.Item(4, N).Value) & "' And [Code] = '" & Sql_Str(.Item(2, N).Value) & "' And [Mensure] = '" & Sql_Str(SCode.Text) & "'", "Stock_C", DS)
                        If DS.Tables("Stock_C").Rows.Count = 0 Then
                            ' Type is '1' when Users_Check(11) is set and column 9 equals the
                            ' item's Type2, and '0' otherwise. A new row starts with the unit
                            ' price from column 12 and with zero Qty and Total.
                            If Users_Check(11) = True AndAlso .Item(9, N).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                                Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", _
                                            DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", 0, '" & Sql_Str(.Item(2, N).Value) & "', '" & Sql_Str(SName.Text) & "', '" & Sql_Str(SCode.Text) & "', '" & Sql_Str(.Item(4, N).Value) & "', '1', 0, '', " & Val(.Item(12, N).Value) & ", 0")

                            Else
                                Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", _
                                            DS.Tables("Stock_A").Rows(0).Item("Number").ToString & ", 0, '" & Sql_Str(.Item(2, N).Value) & "', '" & Sql_Str(SName.Text) & "', '" & Sql_Str(SCode.Text) & "', '" & Sql_Str(.Item(4, N).Value) & "', '0', 0, '', " & Val(.Item(12, N).Value) & ", 0")
                            End If
                        Else
                            ' For an existing entry only UPrice is refreshed, and only on the row
                            ' whose Type matches the same '1'/'0' rule.
                            If Users_Check(11) = True AndAlso .Item(9, N).Value = DS.Tables("Stock_A").Rows(0).Item("Type2").ToString Then
                                Data_UpDate("Stock_C", "[UPrice] = " & Val(.Item(12, N).Value), " Where [Color] = '" & Sql_Str(.Item(4, N).Value) _
                                            & "' And [Code] = '" & Sql_Str(.Item(2, N).Value) & "' And [Mensure] = '" & Sql_Str(SCode.Text) & "' " _
                                            & "And [Type] = '1'")
                            Else
                                Data_UpDate("Stock_C", "[UPrice] = " & Val(.Item(12, N).Value), " Where [Color] = '" & Sql_Str(.Item(4, N).Value) _
                                            & "' And [Code] = '" & Sql_Str(.Item(2, N).Value) & "' And [Mensure] = '" & Sql_Str(SCode.Text) & "' " _
                                            & "And [Type] = '0'")
                            End If
                        End If
                        DS.Tables("Stock_C").Clear()
                    End If
                    ' Stock_A is cleared after each row so that Rows(0) on the next row refers to
                    ' that row's item.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                End If
            Next
        End With
        ' CodeInv 4 matches the "4" passed to Read_NumB_Stock_F. Totals are taken from the text
        ' boxes SumNumbers fills, and UserName and LastDate record who saved and when.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 4, " _
                    & "[Date] = '" & Format(SDate.Value, S_Date) & "', " _
                    & "[NumInv] = '" & Sql_Str(NumInv.Text) & "', " _
                    & "[NoInv] = '" & NoInv & "', " _
                    & "[NoInvE] = '" & To_English(NoInv) & "', " _
                    & "[Total] = " & Val(Total.Text) & ", [SolNet] = " & Val(SolNet.Text) & ", [SolH] = " & Val(SolH.Text) & ", " _
                    & "[MVAT] = " & MVAT & ", [Discount] = " & Val(Discount.Text) & ", " _
                    & "[Money] = '" & SMoney.Text & "', [RMoney] = '" & RMoney.Text & "', " _
                    & "[SolM] = " & Val(SolM.Text) & ", [NumCode] = " & NumCode & ", [Code] = '" _
                    & Sql_Str(SCode.Text) & "', [Name] = '" & Sql_Str(SName.Text) & "', [Customer] = '" & Sql_Str(Customer.Text) & "', " _
                    & "[TSale] = '" & Sql_Str(TSale.Text) & "', [TSaleE] = '" & Sql_Str(To_English(TSale.Text)) & "', " _
                    & "[Pay] = '" & Sql_Str(Pay.Text) & "', " _
                    & "[TPay] = '" & Sql_Str(TPay.Text) & "', [TPayE] = '" & Sql_Str(To_English(TPay.Text)) & "', " _
                    & "[PayTime] = " & Val(PayTime.Text) & ", [Note] = '" & Sql_Str(Note.Text) & "', " _
                    & "[SalesMan] = '" & Sql_Str(SalesMan.Text) & "', [Audit] = " & Change_To_String(Audit.Checked) & ", " _
                    & "[SP] = " & Change_To_String(SP.Checked) & ", " _
                    & "[UserName] = '" & Users_UserName & "', " _
                    & "[LastDate] = '" & Format(Now.Date(), S_Date) & "'", " Where [Number] = " & NumRec)
        ' Majed runs again now that NumRec is set, so print and invoice can be re-enabled.
        Majed()
        Cursor = Cursors.Default
        ' The title shows the order type, the user and NumB.
        Text = NoInv & " / " & Users_UserName & " - " & NumB
        Exit Sub
' The handler resets the cursor and reports the error. Ok is set to False, so S_Save does not
' treat the order as saved.
SS_Save_Err:
        Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Prepares a value for a quoted SQL literal by doubling single quotes, so O'Neil becomes
    ''' O''Neil. Convert.ToString turns Nothing or DBNull into "".
    ''' </summary>
    Private Function Sql_Str(ByVal Value As Object) As String
        Sql_Str = Convert.ToString(Value).Replace("'", "''")
        ' On MySQL backslashes are also doubled, because MySQL reads a backslash inside a string
        ' as an escape by default.
        If DatabaseType = DBType.MySQL Then Sql_Str = Sql_Str.Replace("\", "\\")
    End Function

End Class
