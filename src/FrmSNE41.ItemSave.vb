' Saves the grid as a transfer document. SS_Save first calls RemoveTransferItemsBalance for the
' current NumRec and creates an empty Stock_F header if the document is new. For each row that has
' a code, it makes sure the item exists, creating Stock_V, Stock_W and Stock_A records when the
' code is missing. It then posts the movement and writes two Stock_G lines, one for the source
' stock and one for the destination stock. Finally it fills the Stock_F header and calls Majed.
' SqlStr escapes every text value placed in the SQL strings.
Imports System.Drawing.Printing
Imports System.Data.Sql
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Shared.TableLogOnInfo
Imports CrystalDecisions.CrystalReports.Engine

Partial Public Class FrmSNE41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' NumP numbers the Stock_G lines, with two per saved row: the first row writes Num 1 and 2,
    ''' the second writes 3 and 4, and so on. Rows without a code consume no numbers.
    ''' </summary>
    Private Sub SS_Save()
        On Error GoTo SS_Save_Err
        Cursor = Cursors.WaitCursor

        NumP = 1
        ' Runs before anything is written, with whatever NumRec holds, including 0 for a new
        ' document.
        Call RemoveTransferItemsBalance(NumRec)
        Dim Sc_Code, SSdate, SSdate2, Rs_Noinv As String
        Dim l As Integer

        ' NumRec 0 marks a new document. It reads NumB for invoice code "7" and creates an empty
        ' Stock_F record; that record's Number is used for every Stock_G line and for the final
        ' header update.
        If NumRec = 0 Then
            Call Read_NumB_Stock_F("7", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If

        With DG
            For l = 0 To .RowCount - 1
                If .Item(2, l).Value <> "" Then
                    Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(.Item(2, l).Value) & "'", "Stock_A", DS)
                    ' An unknown code creates the item. A missing source-stock name from column 0
                    ' becomes a new Stock_V record, and a missing group from column 1 becomes a
                    ' new Stock_W record, each with a fresh code.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_V] Where [Name] = '" & SqlStr(.Item(0, l).Value) & "'", "Stock_V", DS)
                        If DS.Tables("Stock_V").Rows.Count = 0 Then
                            Sc_Code = Read_SCode_Stock("Stock_V")
                            T_NumRec = Add_Rec_Empty(17, "Stock_V")
                            Call Data_UpDate("Stock_V", "[Code] = '" & SqlStr(Sc_Code) & "', " & "[Name] = '" & SqlStr(.Item(0, l).Value) & "'", _
                                                        " Where [Number] = " & T_NumRec)
                        End If
                        DS.Tables("Stock_V").Clear()
                        Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlStr(.Item(1, l).Value) & "'", "Stock_W", DS)
                        If DS.Tables("Stock_W").Rows.Count = 0 Then
                            Sc_Code = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Call Data_UpDate("Stock_W", "[Code] = '" & SqlStr(Sc_Code) & "', " & "[Name] = '" & SqlStr(.Item(1, l).Value) & "'", _
                                                        " Where [Number] = " & T_NumRec)
                        Else
                            Sc_Code = DS.Tables("Stock_W").Rows(0)("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()

                        ' The new Stock_A record takes its fields from the grid, using the column
                        ' layout chosen by Users_Check(11).
                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        If Users_Check(11) = True Then
                            Call Data_UpDate("Stock_A", "[Code] = '" & SqlStr(.Item(2, l).Value) & "', " & "[NameA] = '" & SqlStr(.Item(3, l).Value) & "', " & _
                                                                 "[SGroup] = '" & SqlStr(.Item(1, l).Value) & "', " & "[Mensure] = '" & SqlStr(.Item(6, l).Value) & "', " & _
                                                                 "[Color] = '" & SqlStr(.Item(7, l).Value) & "', " & "[Money] = '" & SqlStr(Users_Money) & "', " & "[RMoney] = '" & _
                                                                 SqlStr(Users_RmzMoney) & "', " & "[Type1] = '" & SqlStr(.Item(9, l).Value) & "', " & "[Serial1] = '" & SqlStr(.Item(4, l).Value) & "'", _
                                                                 " Where [Number] = " & tNumInv)
                        Else
                            Call Data_UpDate("Stock_A", "[Code] = '" & SqlStr(.Item(2, l).Value) & "', " & "[NameA] = '" & SqlStr(.Item(3, l).Value) & "', " & _
                                                                 "[SGroup] = '" & SqlStr(.Item(1, l).Value) & "', " & "[Mensure] = '" & SqlStr(.Item(5, l).Value) & "', " & _
                                                                 "[Color] = '" & SqlStr(.Item(6, l).Value) & "', " & "[Money] = '" & SqlStr(Users_Money) & "', " & "[RMoney] = '" & _
                                                                 SqlStr(Users_RmzMoney) & "', " & "[Serial1] = '" & SqlStr(.Item(4, l).Value) & "'", _
                                                                 " Where [Number] = " & tNumInv)
                        End If

                        ' Re-reads the item so that DS holds its Number, which is written as
                        ' NumCode in both Stock_G lines.
                        Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlStr(.Item(2, l).Value) & "'", "Stock_A", DS)
                    End If

                    ' An empty date cell falls back to the form date SDate. Otherwise the text is
                    ' parsed with CDate and reformatted with S_Date.
                    If .Item(12, l).Value = "" Then
                        SSdate = Format(SDate.Value, S_Date)
                    Else
                        SSdate = Format(CDate(.Item(12, l).Value), S_Date)
                    End If
                    If .Item(13, l).Value = "" Then
                        SSdate2 = Format(SDate.Value, S_Date)
                    Else
                        SSdate2 = Format(CDate(.Item(13, l).Value), S_Date)
                    End If

                    ' The line name is always taken from the item master, unless the group cell is
                    ' "*".
                    If .Item(1, l).Value <> "*" Then .Item(3, l).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    If Users_Check(11) = True Then
                        ' The first line uses the source stock in column 0 with an empty TypeE.
                        ' The second uses the destination stock in column 10 with TypeE 'X'. Both
                        ' carry the same quantity, price and total.
                        Call Add_Moving_Items(Send, .Item(2, l).Value, .Item(0, l).Value, .Item(10, l).Value, .Item(6, l).Value,
                                              .Item(7, l).Value, .Item(9, l).Value, Val(.Item(8, l).Value), "Valid")
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " & _
                                  "[NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], " & _
                                  "[Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                  NumRec & ", " & NumP & ", '" & SqlStr(.Item(0, l).Value) & "', '" & SqlStr(.Item(1, l).Value) & "', " & _
                                  DS.Tables("Stock_A").Rows(0)("Number").ToString & ", " & _
                                  "'" & SqlStr(.Item(2, l).Value) & "', '" & SqlStr(.Item(3, l).Value) & "', '" & SqlStr(.Item(5, l).Value) & "', '" & _
                                  SqlStr(.Item(4, l).Value) & "', '" & SqlStr(.Item(11, l).Value) & "', '" & SqlStr(.Item(6, l).Value) & "', " & _
                                  "'" & SqlStr(.Item(7, l).Value) & "', '" & SSdate & "', '" & SSdate2 & "', '" & SqlStr(.Item(9, l).Value) & "', " & _
                                  "'', " & "0, " & "0, " & Val(.Item(8, l).Value) & ", " & _
                                  Val(.Item(14, l).Value) & ", " & Val(.Item(15, l).Value) & ", " & "0, " & "0, " & Change_To_String(False))
                        NumP = NumP + 1
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " & _
                                  "[NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], " & _
                                  "[Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                  NumRec & ", " & NumP & ", '" & SqlStr(.Item(10, l).Value) & "','" & SqlStr(.Item(1, l).Value) & "', " & _
                                  DS.Tables("Stock_A").Rows(0)("Number").ToString & ", " & _
                                  "'" & SqlStr(.Item(2, l).Value) & "', '" & SqlStr(.Item(3, l).Value) & "', '" & SqlStr(.Item(5, l).Value) & "', '" & _
                                  SqlStr(.Item(4, l).Value) & "', '" & SqlStr(.Item(11, l).Value) & "', '" & SqlStr(.Item(6, l).Value) & "', " & _
                                  "'" & SqlStr(.Item(7, l).Value) & "', '" & SSdate & "', '" & SSdate2 & "', '" & SqlStr(.Item(9, l).Value) & "', " & _
                                  "'X', " & "0, " & "0, " & Val(.Item(8, l).Value) & ", " & _
                                  Val(.Item(14, l).Value) & ", " & Val(.Item(15, l).Value) & ", " & "0, " & "0, " & Change_To_String(False))
                    Else
                        ' In this layout the Serial field receives Val of column 7, Type receives
                        ' Val of column 8, and Qty receives the count in column 9.
                        Call Add_Moving_Items11(Send, .Item(2, l).Value, .Item(0, l).Value, .Item(10, l).Value, .Item(5, l).Value, .Item(6, l).Value,
                                                Val(.Item(7, l).Value), Val(.Item(9, l).Value), "Valid")
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " & _
                                  "[NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], " & _
                                  "[Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                  NumRec & ", " & NumP & ", '" & SqlStr(.Item(0, l).Value) & "', '" & SqlStr(.Item(1, l).Value) & "', " & _
                                  DS.Tables("Stock_A").Rows(0)("Number").ToString & ", " & _
                                  "'" & SqlStr(.Item(2, l).Value) & "', '" & SqlStr(.Item(3, l).Value) & "', '" & Val(.Item(7, l).Value) & "'," & _
                                  " '" & SqlStr(.Item(4, l).Value) & "', '" & SqlStr(.Item(11, l).Value) & "', '" & SqlStr(.Item(5, l).Value) & "', " & _
                                  "'" & SqlStr(.Item(6, l).Value) & "', '" & SSdate & "', '" & SSdate2 & "', '" & Val(.Item(8, l).Value) & "', " & _
                        "'', " & "0, " & "0, " & Val(.Item(9, l).Value) & ", " & _
                        Val(.Item(14, l).Value) & ", " & Val(.Item(15, l).Value) & ", " & "0, " & "0, " & Change_To_String(False))
                        NumP = NumP + 1
                        Call Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , " & _
                                  "[NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], " & _
                                  "[Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", _
                                  NumRec & ", " & NumP & ", '" & SqlStr(.Item(10, l).Value) & "','" & SqlStr(.Item(1, l).Value) & "', " & _
                                  DS.Tables("Stock_A").Rows(0)("Number").ToString & ", " & _
                                  "'" & SqlStr(.Item(2, l).Value) & "', '" & SqlStr(.Item(3, l).Value) & "', '" & Val(.Item(7, l).Value) & "'," & _
                                  " '" & SqlStr(.Item(4, l).Value) & "', '" & SqlStr(.Item(11, l).Value) & "', '" & SqlStr(.Item(5, l).Value) & "', " & _
                                  "'" & SqlStr(.Item(6, l).Value) & "', '" & SSdate & "', '" & SSdate2 & "', '" & Val(.Item(8, l).Value) & "', " & _
                        "'X', " & "0, " & "0, " & Val(.Item(9, l).Value) & ", " & _
                        Val(.Item(14, l).Value) & ", " & Val(.Item(15, l).Value) & ", " & "0, " & "0, " & Change_To_String(False))

                    End If
                    ' Clearing Stock_A per row means the next row's lookup starts from an empty
                    ' table.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1

                End If
            Next
        End With

        ' Send picks one of two status texts. The text is stored in SSend, and its To_English form
        ' is stored in SSendE.
        If Send = True Then
            Rs_Noinv = "مرحل"
        Else
            Rs_Noinv = "غير مرحل"
        End If
        ' CodeInv 7 matches the code passed to Read_NumB_Stock_F. The total comes from SumNum,
        ' CPay is 0, and LastDate is today's date.
        Call Data_UpDate("Stock_F", "[NumB] = " & NumB & _
                         ", [CodeInv] = 7, " & "[Date] = '" & Format(SDate.Value, S_Date) & "', " & _
                         "[NumInv] = '" & SqlStr(NumInv.Text) & "', " & "[NoInv] = 'مناقلة', " & "[Pay] = 'Valid', " & _
                         "[NoInvE] = 'Transfers Of Items', " & "[Total] = " & Val(SumNum.Text) & ", " & _
                         "[Note] = '" & SqlStr(Note.Text) & "', " & "[CPay] = " & 0 & ", " & _
                         "[Audit] = " & Change_To_String(Audit.Checked) & ", " & _
                         "[SP] = " & Change_To_String(SP.Checked) & ", " & _
                         "[Send] = " & Change_To_String(Send) & ", " & "[SSend] = '" & Rs_Noinv & "', " & _
                         "[SSendE] = '" & SqlStr(To_English(Rs_Noinv)) & "', " & "[UserName] = '" & SqlStr(Users_UserName) & "', " & _
                         "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        ' Majed runs only after the header has been written.
        Call Majed()
        Cursor = Cursors.Default
        Text = "Transfer Of Products / " & Users_UserName & " - " & NumB
        Exit Sub
SS_Save_Err:
        ' Lines and records written before the error stay in the database; only the cursor is
        ' restored and the message shown.
        Cursor = Cursors.Default
        MsgBox(Err.Description)
    End Sub

    ''' <summary>
    ''' Convert.ToString turns Nothing and DBNull into an empty string, and quotes are doubled, so
    ''' O'Neil becomes O''Neil.
    ''' </summary>
    Private Function SqlStr(ByVal value As Object) As String
        Return Convert.ToString(value).Replace("'", "''")
    End Function

End Class
