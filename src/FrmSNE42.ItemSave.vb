' Saves the document in the form to the database. SS_Save first calls RemoveTransferItemsBalance
' for the current record and creates an empty Stock_F header when NumRec is 0. It then walks every
' grid row that has a code. An unknown code is added to Stock_A first, creating its Stock_W group
' if needed, and each row then writes a pair of Stock_G lines numbered by the running counter
' NumP. After the rows, the Stock_F header is updated and Majed is called; text values pass
' through SqlText before entering SQL strings.
Imports MySql.Data.MySqlClient
Partial Public Class FrmSNE42
    Inherits Form

    ''' <summary>
    ''' String.Concat turns Nothing into an empty string and any other value into its text. Single
    ''' quotes are then doubled so the value stays inside a quoted SQL literal; for example, ab'c
    ''' becomes ab''c.
    ''' </summary>
    Private Function SqlText(ByVal value As Object) As String
        Return String.Concat(value).Replace("'", "''")
    End Function

    Private Sub SS_Save()
        ' Any failing statement stops the save before the header update, and the error is shown
        ' to the user.
        On Error GoTo SaveFailed

        Me.Cursor = Cursors.WaitCursor
        ' NumP numbers this document's Stock_G lines from 1. The balance removal that follows runs
        ' before any row is written again.
        NumP = 1
        '-----Remove Items Balance------------
        Call RemoveTransferItemsBalance(NumRec)
        '-----End Remove Items Balance------------
        If NumRec = 0 Then
            ' A new document gets its NumB from Read_NumB_Stock_F with code '7', the same 7 later
            ' written to CodeInv. It also gets an empty Stock_F row, whose number becomes NumRec
            ' for every insert below.
            Call Read_NumB_Stock_F("7", NumB, "")
            NumRec = Add_Rec_Empty(13, "Stock_F")
        End If
        Dim SCode As String
        With DG
            For i As Integer = 0 To .RowCount - 1
                ' Rows with an empty code are skipped and use no NumP value.
                If .Item(1, i).Value <> "" Then
                    Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(1, i).Value) & "'", "Stock_A", DS)
                    ' Unknown code: the item is created in Stock_A before the movement lines,
                    ' because those need its Number as NumCode.
                    If DS.Tables("Stock_A").Rows.Count = 0 Then
                        DS.Tables("Stock_A").Clear()
                        Call Read_To_DataSet("SELECT * FROM [Stock_W] Where [Name] = '" & SqlText(.Item(0, i).Value) & "'", "Stock_W", DS)
                        ' The group is matched by the exact name in column 0. A missing group gets
                        ' a new Stock_W row, created empty and then filled with a code from
                        ' Read_SCode_Stock.
                        If DS.Tables("Stock_W").Rows.Count = 0 Then

                            SCode = Read_SCode_Stock("Stock_W")
                            T_NumRec = Add_Rec_Empty(17, "Stock_W")
                            Data_UpDate("Stock_W", "[Code] = '" & SCode & "', [Name] = '" & SqlText(.Item(0, i).Value) & "'", " Where [Number] = " & T_NumRec)
                        Else
                            SCode = DS.Tables("Stock_W").Rows(0)("Code").ToString
                            T_NumRec = DS.Tables("Stock_W").Rows(0)("Number").ToString
                        End If
                        DS.Tables("Stock_W").Clear()

                        tNumInv = Add_Rec_Empty(1, "Stock_A")
                        ' Fields follow the layout chosen by Users_Check(11). Either unit and
                        ' colour come from columns 5 and 6 with the type from column 8, or they
                        ' come from columns 4 and 5 with no type.
                        If Users_Check(11) = True Then
                            Data_UpDate("Stock_A", "[Code] = '" & SqlText(.Item(1, i).Value) & "', " & _
                                               "[NameA] = '" & SqlText(.Item(2, i).Value) & "', " & _
                                               "[SGroup] = '" & SqlText(.Item(0, i).Value) & "', " & _
                                               "[Mensure] = '" & SqlText(.Item(5, i).Value) & "', " & _
                                               "[Color] = '" & SqlText(.Item(6, i).Value) & "', " & _
                                               "[Money] = '" & SqlText(Users_Money) & "', " & _
                                               "[RMoney] = '" & SqlText(Users_RmzMoney) & "', " & _
                                               "[Type1] = '" & SqlText(.Item(8, i).Value) & "', " & _
                                               "[Serial1] = '" & SqlText(.Item(3, i).Value) & "'", " Where [Number] = " & tNumInv)
                        Else
                            Data_UpDate("Stock_A", "[Code] = '" & SqlText(.Item(1, i).Value) & "', " & _
                                               "[NameA] = '" & SqlText(.Item(2, i).Value) & "', " & _
                                               "[SGroup] = '" & SqlText(.Item(0, i).Value) & "', " & _
                                               "[Mensure] = '" & SqlText(.Item(4, i).Value) & "', " & _
                                               "[Color] = '" & SqlText(.Item(5, i).Value) & "', " & _
                                               "[Money] = '" & SqlText(Users_Money) & "', " & _
                                               "[RMoney] = '" & SqlText(Users_RmzMoney) & "', " & _
                                               "[Serial1] = '" & SqlText(.Item(3, i).Value) & "'", " Where [Number] = " & tNumInv)
                        End If
                        ' Re-reads the item so DS holds the new row, whose Number is used as
                        ' NumCode below.
                        Call Read_To_DataSet("SELECT * FROM [Stock_A] Where [Code] = '" & SqlText(.Item(1, i).Value) & "'", "Stock_A", DS)
                    End If
                    Dim FDate As String
                    Dim TDate As String
                    ' An empty start or end date falls back to the document date SDate. Otherwise
                    ' the text is parsed with CDate, where unparsable text raises an error and
                    ' ends the save, and is reformatted with S_Date.
                    If .Item(10, i).Value = "" Then
                        FDate = Format(SDate.Value, S_Date)
                    Else
                        FDate = Format(CDate(.Item(10, i).Value), S_Date)
                    End If
                    If .Item(11, i).Value = "" Then
                        TDate = Format(SDate.Value, S_Date)
                    Else
                        TDate = Format(CDate(.Item(11, i).Value), S_Date)
                    End If

                    ' Unless the group is '*', the grid name is replaced with the catalogue NameA
                    ' before saving. Edits to column 2 therefore survive only on '*' rows.
                    If .Item(0, i).Value <> "*" Then
                        .Item(2, i).Value = DS.Tables("Stock_A").Rows(0)("NameA").ToString
                    End If
                    If Users_Check(11) = True Then
                        '-----Add_Moving_Items_Sales_11-------
                        Add_Moving_Items(Send, .Item(1, i).Value, SName.Text, Customer.Text, .Item(5, i).Value, .Item(6, i).Value, .Item(8, i).Value, Val(.Item(7, i).Value), Pay.Text)
                        ' Each row becomes two Stock_G lines with the same data: the first under
                        ' SName with an empty TypeE, the second under Customer with TypeE 'X'.
                        ' NumP advances between and after the pair, so the first coded row uses
                        ' Num 1 and 2 and the next uses 3 and 4.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(SName.Text) & "', '" & SqlText(.Item(0, i).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(1, i).Value) & "', '" & SqlText(.Item(2, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "', '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(9, i).Value) & "', '" & SqlText(.Item(5, i).Value) & "', '" & SqlText(.Item(6, i).Value) & "', '" & FDate & "', '" & TDate & "', '" & SqlText(.Item(8, i).Value) & "', '', 0, 0, " & Val(.Item(7, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", 0, 0, " & Change_To_String(False))
                        NumP = NumP + 1
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(Customer.Text) & "','" & SqlText(.Item(0, i).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(1, i).Value) & "', '" & SqlText(.Item(2, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "', '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(9, i).Value) & "', '" & SqlText(.Item(5, i).Value) & "', '" & SqlText(.Item(6, i).Value) & "', '" & FDate & "', '" & TDate & "', '" & SqlText(.Item(8, i).Value) & "', 'X', 0, 0, " & Val(.Item(7, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", 0, 0, " & Change_To_String(False))


                    Else
                        Add_Moving_Items11(Send, .Item(1, i).Value, SName.Text, Customer.Text, .Item(4, i).Value, .Item(5, i).Value, Val(.Item(6, i).Value), Val(.Item(8, i).Value), Pay.Text)
                        ' In this layout, Serial receives Val of column 6 (the quantity) and Type
                        ' receives column 7 (NumType). Qty receives column 8, the quantity times
                        ' NumType; for example, 3 × 12 gives Qty 36.
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(SName.Text) & "', '" & SqlText(.Item(0, i).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(1, i).Value) & "', '" & SqlText(.Item(2, i).Value) & "', '" & Val(.Item(6, i).Value) & "', '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(9, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "', '" & SqlText(.Item(5, i).Value) & "', '" & FDate & "', '" & TDate & "', '" & Val(.Item(7, i).Value) & "', '', 0, 0, " & Val(.Item(8, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", 0, 0, " & Change_To_String(False))
                        NumP = NumP + 1
                        Data_Insert("Stock_G", "[Number], [Num], [Stock], SGroup , [NumCode], [Code], [Name], [Serial], [BarCode], [Note], [Mensure], [Color], [Date1], [Date2], [Type], [TypeE], [Discount], [VAT], [Qty], [UPrice], [Total], [TVAT], [SolRet], [Gather]", NumRec & ", " & NumP & ", '" & SqlText(Customer.Text) & "','" & SqlText(.Item(0, i).Value) & "', " & DS.Tables("Stock_A").Rows(0)("Number").ToString & ", '" & SqlText(.Item(1, i).Value) & "', '" & SqlText(.Item(2, i).Value) & "', '" & Val(.Item(6, i).Value) & "', '" & SqlText(.Item(3, i).Value) & "', '" & SqlText(.Item(9, i).Value) & "', '" & SqlText(.Item(4, i).Value) & "', '" & SqlText(.Item(5, i).Value) & "', '" & FDate & "', '" & TDate & "', '" & Val(.Item(7, i).Value) & "', 'X', 0, 0, " & Val(.Item(8, i).Value) & ", " & Val(.Item(12, i).Value) & ", " & Val(.Item(13, i).Value) & ", 0, 0, " & Change_To_String(False))
                    End If

                    ' Clears Stock_A so that Rows(0) on the next pass is that row's item, not this
                    ' one.
                    DS.Tables("Stock_A").Clear()
                    NumP = NumP + 1
                End If
            Next i
        End With
        Dim CA As String
        ' Send picks one of two status labels. The label goes to SSend and its To_English form to
        ' SSendE.
        If Send = True Then
            CA = "مرحل"
        Else
            CA = "غير مرحل"
        End If
        ' Written with NumRec, so it updates either the existing header or the one created above.
        ' NoInv is stored as-is in NoInvE and through To_Arabic in NoInv, and CPay and Payment are
        ' set to 0.
        Data_UpDate("Stock_F", "[NumB] = " & NumB & ", " & _
                               "[CodeInv] = 7" & ", " & _
                               "[Date] = '" & Format(SDate.Value, S_Date) & "', " & _
                               "[NumInv] = '" & SqlText(NumInv.Text) & "', " & _
                               "[NumOrder] = '" & SqlText(NumOrder.Text) & "', " & _
                               "[NoInvE] = '" & SqlText(NoInv) & "', " & _
                               "[NoInv] = '" & SqlText(To_Arabic(NoInv)) & "', " & _
                               "[Name] = '" & SqlText(SName.Text) & "', " & _
                               "[Customer] = '" & SqlText(Customer.Text) & "', " & _
                               "[Total] = " & Val(SumNum.Text) & ", " & _
                               "[Pay] = '" & SqlText(Pay.Text) & "', " & _
                               "[SalesMan] = '" & SqlText(SalesMan.Text) & "', " & _
                               "[Note] = '" & SqlText(Note.Text) & "', " & _
                               "[CPay] = 0" & ", " & _
                               "[Audit] = " & Change_To_String(Audit.Checked) & ", " & _
                               "[SP] = " & Change_To_String(SP.Checked) & ", " & _
                               "[Send] = " & Change_To_String(Send) & ", " & _
                               "[SSend] = '" & CA & "', " & _
                               "[Payment] = 0, " & _
                               "[SSendE] = '" & To_English(CA) & "', " & _
                               "[UserName] = '" & SqlText(Users_UserName) & "', " & _
                               "[LastDate] = '" & Format(Now.Date, S_Date) & "'", " Where [Number] = " & NumRec)
        Majed()
        Me.Cursor = Cursors.Default
        ' The window title shows the document number, the user and NumB after a successful save.
        Me.Text = NoInv & " Document / " & Users_UserName & " - " & NumB
        Exit Sub
SaveFailed:
        ' Restores the cursor and shows the error. Ok is set False here; the success path does not
        ' change it.
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical, STitle) : Ok = False
    End Sub
End Class
