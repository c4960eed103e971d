Partial Public Class FrmSNE16
    Inherits System.Windows.Forms.Form

#Region "Save"
    ''' <summary>
    ''' Saves the grid as one document under NumRec. Old Stock_G lines and linked Stock_D rows are
    ''' deleted first, and a Stock_F header is created when NumRec is 0. Each row with a code is
    ''' then written as a Stock_G line, adding the item and its warehouse and group when the code is
    ''' unknown. The Stock_F header is updated last. Any runtime error jumps to SS_Save_Err and
    ''' stops the save where it is.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Me.Cursor = Cursors.WaitCursor
        Dim VDate1 As String = "", VDate2 As String = ""
        ' NumP is the line number written to [Num]. It starts at 1 and grows only for rows that
        ' are saved, so skipped rows leave no gaps.
        NumP = 1

        ' The document's lines are removed before the loop, so the grid is written as the full set
        ' of lines rather than added to the old ones.
        Data_Delete("Stock_G", " Where [Number] = " & NumRec)
        ' Only Stock_D rows with a non-empty CodeB and a non-zero NumInv equal to NumRec are
        ' removed, so a NumRec of 0 removes none.
        Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)

        ' A zero NumRec marks a new document. Read_NumB_Stock_F is called with code "4", the same
        ' value later written to [CodeInv], and the new Stock_F record's number becomes NumRec for
        ' every line insert and the header update.
        If NumRec = 0 Then
            Read_NumB_Stock_F("4", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If

        With DG
            For I As Integer = 0 To .RowCount - 1
                ' A row with an empty code cell, or a cell that is Nothing (which compares equal
                ' to ""), is skipped entirely.
                If .Item(2, I).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Str(.Item(2, I).Value) & "'", "Stock_A", DS)
                    ' An unknown code is created on the spot. The warehouse name in column 0 is
                    ' added to Stock_V and the group name in column 1 to Stock_W if missing, then
                    ' a new Stock_A record is added and filled. Each new record is first added
                    ' empty and then filled by Data_UpDate on its Number.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()

                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & Sql_Str(.Item(0, I).Value) & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            VDate1 = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & VDate1 & "', [Name] = '" & Sql_Str(.Item(0, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        End If
                        DS.Tables("Stock_V").Clear()

                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & Sql_Str(.Item(1, I).Value) & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            VDate1 = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & VDate1 & "', [Name] = '" & Sql_Str(.Item(1, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        Else
                            VDate1 = DS.Tables("Stock_W").Rows(0)("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()

                        ' The new item takes its fields from the grid in the active layout. With
                        ' Users_Check(11) set, measure and colour come from columns 6 and 7 and
                        ' Type1 from column 9. Otherwise they come from columns 5 and 6 and no
                        ' type is written.
                        tNumInv = Add_Rec_Empty(1, "Stock_A")

                        If Users_Check(11) = True Then
                            Data_UpDate("Stock_A", "[Code] = '" & Sql_Str(.Item(2, I).Value) & "', " & _
                                                   "[NameA] = '" & Sql_Str(.Item(3, I).Value) & "', " & _
                                                   "[SGroup] = '" & Sql_Str(.Item(1, I).Value) & "', " & _
                                                   "[Mensure] = '" & Sql_Str(.Item(6, I).Value) & "', " & _
                                                   "[Color] = '" & Sql_Str(.Item(7, I).Value) & "', " & _
                                                   "[Money] = '" & SMoney.Text & "', " & _
                                                   "[RMoney] = '" & RMoney.Text & "', " & _
                                                   "[Type1] = '" & Sql_Str(.Item(9, I).Value) & "', " & _
                                                   "[Serial1] = '" & Sql_Str(.Item(4, I).Value) & "'", _
                                                   " Where [Number] = " & tNumInv)
                        Else
                            Data_UpDate("Stock_A", "[Code] = '" & Sql_Str(.Item(2, I).Value) & "', " & _
                                                   "[NameA] = '" & Sql_Str(.Item(3, I).Value) & "', " & _
                                                   "[SGroup] = '" & Sql_Str(.Item(1, I).Value) & "', " & _
                                                   "[Mensure] = '" & Sql_Str(.Item(5, I).Value) & "', " & _
                                                   "[Color] = '" & Sql_Str(.Item(6, I).Value) & "', " & _
                                                   "[Money] = '" & SMoney.Text & "', " & _
                                                   "[RMoney] = '" & RMoney.Text & "', " & _
                                                   "[Serial1] = '" & Sql_Str(.Item(4, I).Value) & "'", _
                                                   " Where [Number] = " & tNumInv)
                        End If
                        ' The item is read back so that row 0 of Stock_A exists for the line
                        ' insert below, which needs its Number and Gather.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & Sql_Str(.Item(2, I).Value) & "'", "Stock_A", DS)
                    End If

                    ' Empty date cells in columns 16 and 17 fall back to SDate. Filled cells go
                    ' through CDate, so text that is not a date raises an error and ends the save
                    ' in SS_Save_Err.
                    If .Item(16, I).Value = "" Then
                        VDate1 = Format(SDate.Value, S_Date)
                    Else
                        VDate1 = Format(CDate(.Item(16, I).Value), S_Date)
                    End If
                    If .Item(17, I).Value = "" Then
                        VDate2 = Format(SDate.Value, S_Date)
                    Else
                        VDate2 = Format(CDate(.Item(17, I).Value), S_Date)
                    End If

                    ' Except on rows whose group is "*", the name cell is replaced with the stored
                    ' NameA, so the saved line carries the item's own name.
                    If .Item(1, I).Value <> "*" Then
                        .Item(3, I).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    End If

                    ' Both inserts fill the same Stock_G columns from different grid columns. In
                    ' this layout column 5 goes to Serial, 6 and 7 to Mensure and Color, 9 to Type
                    ' and 8 to Qty. In the other layout Val of column 7 goes to Serial, 5 and 6 to
                    ' Mensure and Color, Val of column 8 to Type, and the total in column 9 to
                    ' Qty. For example, quantity 3 with NumType 12 saves Qty 36 and Type '12'.
                    ' Both layouts write SolRet 0 and an empty TypeE.
                    If Users_Check(11) = True Then
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Sql_Str(.Item(0, I).Value) & "', '" & Sql_Str(.Item(1, I).Value) & "', " & _
                                    DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Sql_Str(.Item(2, I).Value) & "', '" & Sql_Str(.Item(3, I).Value) & "', '" & Sql_Str(.Item(5, I).Value) & "', '" & Sql_Str(.Item(4, I).Value) & "', '" & Sql_Str(.Item(15, I).Value) & "', '" & Sql_Str(.Item(6, I).Value) & "'" & _
                                  ", '" & Sql_Str(.Item(7, I).Value) & "', '" & VDate1 & "', '" & VDate2 & "', '" & Sql_Str(.Item(9, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(8, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                    Else
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & Sql_Str(.Item(0, I).Value) & "', '" & Sql_Str(.Item(1, I).Value) & "', " & _
                                    DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & Sql_Str(.Item(2, I).Value) & "', '" & Sql_Str(.Item(3, I).Value) & "', '" & Val(.Item(7, I).Value) & "'," & " '" & Sql_Str(.Item(4, I).Value) & "', '" & Sql_Str(.Item(15, I).Value) & "', '" & Sql_Str(.Item(5, I).Value) & "', '" & Sql_Str(.Item(6, I).Value) & "', '" & VDate1 & "', '" & VDate2 & "', '" & Val(.Item(8, I).Value) & "', '', " & Val(.Item(10, I).Value) & ", " & Val(.Item(11, I).Value) & "," & " " & Val(.Item(9, I).Value) & ", " & Val(.Item(12, I).Value) & ", " & Val(.Item(13, I).Value) & ", " & Val(.Item(14, I).Value) & ", 0, " & Change_To_String(DS.Tables("Stock_A").Rows(0)("Gather").ToString))
                    End If

                    ' For a purchase quote, the serial in column 4 is kept as a Stock_C [Color]
                    ' row for this item and SCode.Text. These are the rows Check_Wafa searches
                    ' when a typed serial matches no item. There, Type "1" makes the row use
                    ' Type2.
                    If NoInv = "Purchase Quote" And .Item(4, I).Value <> "" Then
                        Read_To_DataSet("SELECT * FROM [Stock_C] Where [Color] = '" & Sql_Str(.Item(4, I).Value) & "' And [Code] = '" & Sql_Str(.Item(2, I).Value) & "' And [Mensure] = '" & Sql_Str(SCode.Text) & "'", "Stock_C", DS)
                        ' If no Stock_C row exists, one is inserted with the unit price and with
                        ' Qty and Total set to 0. Type is "1" only when, in the Users_Check(11)
                        ' layout, the row's type equals the item's Type2. If a row exists, only
                        ' its UPrice is updated, matched on the same Type.
                        If DS.Tables("Stock_C").Rows.Count = 0 Then
                            If Users_Check(11) = True AndAlso .Item(9, I).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                                Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", DS.Tables("Stock_A").Rows(0)("Number").ToString & ", 0, '" & Sql_Str(.Item(2, I).Value) & "', '" & Sql_Str(SName.Text) & "'" & ", '" & Sql_Str(SCode.Text) & "', '" & Sql_Str(.Item(4, I).Value) & "', '1', 0, '', " & Val(.Item(12, I).Value) & ", 0")
                            Else
                                Data_Insert("Stock_C", "[Number], [NumCode], [Code], [Name], [Mensure], [Color], [Type], [Qty], [TPrice], [UPrice], [Total]", DS.Tables("Stock_A").Rows(0)("Number").ToString & ", 0, '" & Sql_Str(.Item(2, I).Value) & "', '" & Sql_Str(SName.Text) & "'" & ", '" & Sql_Str(SCode.Text) & "', '" & Sql_Str(.Item(4, I).Value) & "', '0', 0, '', " & Val(.Item(12, I).Value) & ", 0")
                            End If
                        Else
                            If Users_Check(11) = True AndAlso .Item(9, I).Value = DS.Tables("Stock_A").Rows(0)("Type2").ToString Then
                                Data_UpDate("Stock_C", "[UPrice] = " & Val(.Item(12, I).Value), " Where [Color] = '" & Sql_Str(.Item(4, I).Value) & "' And [Code] = '" & Sql_Str(.Item(2, I).Value) & "' And [Mensure] = '" & Sql_Str(SCode.Text) & "' " & _
                                            "And [Type] = '1'")
                            Else
                                Data_UpDate("Stock_C", "[UPrice] = " & Val(.Item(12, I).Value), " Where [Color] = '" & Sql_Str(.Item(4, I).Value) & "' And [Code] = '" & Sql_Str(.Item(2, I).Value) & "' And [Mensure] = '" & Sql_Str(SCode.Text) & "' " & _
                                            "And [Type] = '0'")
                            End If
                        End If
                        DS.Tables("Stock_C").Clear()
                    End If

                    ' Stock_A is cleared only here because the Stock_C step above still reads its
                    ' row 0. Clearing it keeps this row's item out of the next row's count and
                    ' Rows(0) reads.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                End If
            Next
        End With

        'Save Stock_F
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", " & _
                    "[CodeInv] = 4, " & _
                    "[Date] = '" & Format(SDate.Value, S_Date) & "', " & _
                    "[NumInv] = '" & Sql_Str(NumInv.Text) & "', " & _
                    "[NoInvE] = '" & NoInv & "', " & _
                    "[NoInv] = '" & To_Arabic(NoInv) & "', " & _
                    "[Total] = " & Val(Total.Text) & ", " & _
                    "[SolNet] = " & Val(SolNet.Text) & ", " & _
                    "[SolH] = " & Val(SolH.Text) & ", " & _
                    "[MVAT] = " & MVAT & ", " & _
                    "[Discount] = " & Val(Discount.Text) & ", " & _
                    "[Money] = '" & SMoney.Text & "', " & _
                    "[RMoney] = '" & RMoney.Text & "', " & _
                    "[SolM] = " & Val(SolM.Text) & ", " & _
                    "[NumCode] = " & NumCode & ", " & _
                    "[Code] = '" & Sql_Str(SCode.Text) & "', " & _
                    "[Name] = '" & Sql_Str(SName.Text) & "', " & _
                    "[Customer] = '" & Sql_Str(Customer.Text) & "', " & _
                    "[TSaleE] = '" & Sql_Str(TSale.Text) & "', " & _
                    "[TSale] = '" & Sql_Str(To_Arabic(TSale.Text)) & "', " & _
                    "[Pay] = '" & Sql_Str(Pay.Text) & "', " & _
                    "[TPayE] = '" & Sql_Str(TPay.Text) & "', " & _
                    "[TPay] = '" & Sql_Str(To_Arabic(TPay.Text)) & "', " & _
                    "[PayTime] = " & Val(PayTime.Text) & ", " & _
                    "[Note] = '" & Sql_Str(Note.Text) & "', " & _
                    "[SalesMan] = '" & Sql_Str(SalesMan.Text) & "', " & _
                    "[Audit] = " & Change_To_String(Audit.Checked) & ", " & _
                    "[SP] = " & Change_To_String(SP.Checked) & ", " & _
                    "[UserName] = '" & Users_UserName & "', " & _
                    "[LastDate] = '" & Format(Now.Date, S_Date) & "'", _
                    " Where [Number] = " & NumRec)

        ' Majed runs only after every line and the header have been written.
        Majed()

        Me.Cursor = Cursors.Default
        ' The title shows the document kind, the user and NumB, which for a new document is the
        ' number read when its record was created.
        Me.Text = NoInv & " / " & Users_UserName & " - " & NumB
        Exit Sub
' The cursor is restored and Ok is set to False to mark that the save did not finish.
SS_Save_Err:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub

    ''' <summary>
    ''' Sql_Str prepares any value for a single-quoted SQL literal. Convert.ToString turns Nothing
    ''' into "", and apostrophes are doubled, so it's becomes it''s.
    ''' </summary>
    Private Function Sql_Str(ByVal Value As Object) As String
        Sql_Str = Convert.ToString(Value).Replace("'", "''")
        ' MySQL treats a backslash as an escape inside string literals by default, so a\b is sent
        ' as a\\b and stored as typed.
        If DatabaseType = DBType.MySQL Then Sql_Str = Sql_Str.Replace("\", "\\")
    End Function
#End Region

End Class
