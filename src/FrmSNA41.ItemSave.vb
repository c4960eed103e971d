Partial Public Class FrmSNA41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves the transfer card held in the grid. Each grid row that has an item code first gets its
    ''' item record, creating it in Stock_A when the code is new. It then becomes two Stock_G lines
    ''' under NumRec. Finally the Stock_F header is rewritten with the card totals and posting
    ''' state.
    ''' </summary>
    Private Sub SS_Save()

        ' Any error jumps straight to the handler below. Rows already inserted stay written, and
        ' the header may not be updated.
        On Error GoTo SS_Save_Err

        Cursor = Cursors.WaitCursor
        ' NumP numbers the Stock_G lines of this card. Each saved row takes two numbers: the first
        ' row gets 1 and 2, the second gets 3 and 4.
        NumP = 1

        ' This runs before the check below, so for a card never saved it receives NumRec = 0.
        RemoveTransferItemsBalance(NumRec)

        ' NumRec = 0 marks an unsaved card. A fresh NumB is read, and the returned number of the
        ' new empty Stock_F record becomes the key for every Stock_G line and for the header
        ' update.
        If NumRec = 0 Then
            Read_NumB_Stock_F("7", NumB, "")

            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If

        Dim S_Code As String
        Dim S_Date1 As String, S_Date2 As String
        With DG
            For I As Integer = 0 To (.RowCount - 1)
                ' Rows without a code are skipped and consume no NumP values.
                If .Item(2, I).Value <> "" Then
                    ' If the code is not in Stock_A yet, the item is created, together with any
                    ' missing store name (column 0) in Stock_V and group name (column 1) in
                    ' Stock_W.
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, I).Value) & "'", "Stock_A", DS)
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()

                        ' A store name that already exists needs nothing more. A new one is given
                        ' a code from Read_SCode_Stock.
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlText(.Item(0, I).Value) & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            S_Code = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Data_UpDate("Stock_V", "[Code] = '" & S_Code & "', " & "[Name] = '" & SqlText(.Item(0, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        End If
                        DS.Tables("Stock_V").Clear()

                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText(.Item(1, I).Value) & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            S_Code = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & S_Code & "', " & "[Name] = '" & SqlText(.Item(1, I).Value) & "'", " Where [Number] = " & T_NumRec)
                        Else
                            S_Code = DS.Tables("Stock_W").Rows(0)("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()
                        ' The two grid layouts take measure and colour from different columns.
                        ' Type1 is written only when Users_Check(11) is set.
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        If Users_Check(11) = True Then
                            Data_UpDate("Stock_A", "[Code] = '" & SqlText(.Item(2, I).Value) & "', " & "[NameA] = '" & SqlText(.Item(3, I).Value) & "', " & "[SGroup] = '" & SqlText(.Item(1, I).Value) & "', " & "[Mensure] = '" & SqlText(.Item(6, I).Value) & "', " & "[Color] = '" & SqlText(.Item(7, I).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Type1] = '" & SqlText(.Item(9, I).Value) & "', " & "[Serial1] = '" & SqlText(.Item(4, I).Value) & "'", " Where [Number] = " & tNumInv)
                        Else
                            Data_UpDate("Stock_A", "[Code] = '" & SqlText(.Item(2, I).Value) & "', " & "[NameA] = '" & SqlText(.Item(3, I).Value) & "', " & "[SGroup] = '" & SqlText(.Item(1, I).Value) & "', " & "[Mensure] = '" & SqlText(.Item(5, I).Value) & "', " & "[Color] = '" & SqlText(.Item(6, I).Value) & "', " & "[Money] = '" & Users_Money & "', " & "[RMoney] = '" & Users_RmzMoney & "', " & "[Serial1] = '" & SqlText(.Item(4, I).Value) & "'", " Where [Number] = " & tNumInv)
                        End If
                        ' The new item is read back, so Rows(0) holds its Number and NameA for the
                        ' inserts below.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(2, I).Value) & "'", "Stock_A", DS)
                    End If

                    ' An empty start or end date cell falls back to the card date SDate.
                    If .Item(12, I).Value = "" Then
                        S_Date1 = Format(SDate.Value, S_Date)
                    Else
                        S_Date1 = Format(CDate(.Item(12, I).Value), S_Date)
                    End If
                    If .Item(13, I).Value = "" Then
                        S_Date2 = Format(SDate.Value, S_Date)
                    Else
                        S_Date2 = Format(CDate(.Item(13, I).Value), S_Date)
                    End If

                    ' Unless the group cell is "*", the typed name is replaced by the stored
                    ' NameA. The saved line and the grid then show the catalogue name.
                    If .Item(1, I).Value <> "*" Then .Item(3, I).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString

                    If Users_Check(11) = True Then
                        ' With Users_Check(11), the lines take serial from column 5, measure 6,
                        ' colour 7, quantity 8 and type 9. The first line takes Stock from column
                        ' 0 with TypeE empty. The second takes Stock from column 10 with TypeE
                        ' 'X'. Both carry the same quantity, unit price (14) and total (15).
                        Add_Moving_Items(Send, .Item(2, I).Value, .Item(0, I).Value, .Item(10, I).Value, .Item(6, I).Value, .Item(7, I).Value, .Item(9, I).Value, Val(.Item(8, I).Value), "صالحة")
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], " & "SGroup " & ", [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(11, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "'" & ", '" & SqlText(.Item(7, I).Value) & "', '" & S_Date1 & "', '" & S_Date2 & "', '" & SqlText(.Item(9, I).Value) & "', '', 0, 0, " & Val(.Item(8, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & Val(.Item(15, I).Value) & ", 0, 0, " & Change_To_String(False))
                        NumP = (NumP + 1)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], " & "SGroup " & ", [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & SqlText(.Item(10, I).Value) & "'," & "'" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(11, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "'" & ", '" & SqlText(.Item(7, I).Value) & "', '" & S_Date1 & "', '" & S_Date2 & "', '" & SqlText(.Item(9, I).Value) & "', 'X', 0, 0, " & Val(.Item(8, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & Val(.Item(15, I).Value) & ", 0, 0, " & Change_To_String(False))

                    Else
                        ' In the other layout, Serial is Val of column 7, measure is 5, colour is
                        ' 6, Type is Val of column 8 and quantity is Val of column 9. Val gives 0
                        ' for non-numeric text, so a non-numeric serial is saved as 0.
                        Add_Moving_Items11(Send, .Item(2, I).Value, .Item(0, I).Value, .Item(10, I).Value, .Item(5, I).Value, .Item(6, I).Value, Val(.Item(7, I).Value), Val(.Item(9, I).Value), "صالحة")
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], " & "SGroup " & ", [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & SqlText(.Item(0, I).Value) & "', '" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "'" & ", '" & Val(.Item(7, I).Value) & "'," & " '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(11, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "', '" & S_Date1 & "', '" & S_Date2 & "', '" & Val(.Item(8, I).Value) & "', '', 0, 0, " & Val(.Item(9, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & Val(.Item(15, I).Value) & ", 0, 0, " & Change_To_String(False))
                        NumP = (NumP + 1)
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], " & "SGroup " & ", [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", "" & NumRec & ", " & NumP & ", '" & SqlText(.Item(10, I).Value) & "'," & "'" & SqlText(.Item(1, I).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(2, I).Value) & "', '" & SqlText(.Item(3, I).Value) & "'" & ", '" & Val(.Item(7, I).Value) & "'," & " '" & SqlText(.Item(4, I).Value) & "', '" & SqlText(.Item(11, I).Value) & "', '" & SqlText(.Item(5, I).Value) & "', '" & SqlText(.Item(6, I).Value) & "', '" & S_Date1 & "', '" & S_Date2 & "', '" & Val(.Item(8, I).Value) & "', 'X', 0, 0, " & Val(.Item(9, I).Value) & ", " & Val(.Item(14, I).Value) & ", " & Val(.Item(15, I).Value) & ", 0, 0, " & Change_To_String(False))

                    End If
                    ' Emptied after each row, so the next row's count check and Rows(0) see only
                    ' what its own query returns.
                    DS.Tables("Stock_A").Clear()

                    ' This is the second increment for the row, after the one between its two
                    ' inserts. That keeps the following row's lines on fresh numbers.
                    NumP = (NumP + 1)
                End If
            Next I
        End With

        Dim ST_Send As String
        ' Send was settled by S_Save before this call, so the header's text status always matches
        ' the Send flag written with it.
        If Send = True Then
            ST_Send = "مرحل"
        Else
            ST_Send = "غير مرحل"
        End If

        ' Save Bill
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", [CodeInv] = 7, " & "[Date] = '" & Format(SDate.Value, S_Date) & "', " & "[NumInv] = '" & SqlText(NumInv.Text) & "', " & "[NoInv] = 'مناقلة', [Pay] = 'صالحة', [NoInvE] = 'Transfers Of Items', " & "[Total] = " & Val(SumNum.Text) & ", [Note] = '" & SqlText(Note.Text) & "', [CPay] = 0, " & "[Audit] = " & Change_To_String(Audit.Checked) & ", [SP] = " & Change_To_String(SP.Checked) & ", " & "[Send] = " & Change_To_String(Send) & ", [SSend] = '" & ST_Send & "', [SSendE] = '" & To_English(ST_Send) & "', " & "[UserName] = '" & Users_UserName & "', " & "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)

        ' NumRec is now non-zero, so Majed can enable printing for this card.
        Majed()
        Cursor = Cursors.Default
        ' The title shows the user and the card number NumB, which for a new card comes from the
        ' read above.
        Text = "مناقلة المواد / " & Users_UserName & " - " & CStr(NumB)

        Exit Sub
' The handler only restores the cursor and shows the message. Nothing written before the error is
' undone, and the title keeps its old text.
SS_Save_Err:
        Cursor = Cursors.Default
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Doubles each single quote, so a value can sit inside a quoted SQL literal. For example
    ''' O'Neil becomes O''Neil. A Nothing value becomes an empty string through Convert.ToString.
    ''' </summary>
    Private Function SqlText(ByVal V As Object) As String
        Return Replace(Convert.ToString(V), "'", "''")
    End Function

End Class
