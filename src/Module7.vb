' Supports inventory entry grids and the removal of saved documents. One group of routines moves a
' single grid row at a time through module-wide CardG_ variables. A Copy routine reads the current
' row into them, a Cut routine copies and then blanks the row, and a Past routine writes them back
' into the current row or into newly inserted rows, so a copy or cut must come before a paste. The
' plain, SN3 and SN4 variants each use their own column layout. The Remove routines read a stored
' transfer, voucher or invoice into the shared DS, reverse its stock and account effects through
' helper calls, and delete its detail rows.
Imports ADODB
Imports System.Data.OleDb

Module Module7
    ''' <summary>
    ''' Shared working set for the three Remove routines; each loads its tables into it by name and
    ''' empties the tables it used before returning.
    ''' </summary>
    Dim DS As DataSet = New DataSet

#Region "Copy_Past_Invenory"
    ''' <summary>
    ''' Scans rightward from the column after XX and returns the index of the first visible column,
    ''' or -1 when none is left. For example, with columns 0 to 5, XX = 2, column 3 hidden and
    ''' column 4 visible, it returns 4; XX = 5 returns -1 at once because the loop body does not
    ''' run.
    ''' </summary>
    Public Function CCell(ByVal DG As DataGridView, ByVal XX As Integer) As Integer
        'Return Index for Visible Culumn......
        Dim ii As Integer
        For ii = XX + 1 To DG.ColumnCount - 1
            If DG.Columns(ii).Visible = True Then
                Return ii
            End If
        Next ii
        Return -1
    End Function
    ''' <summary>
    ''' Applies one list entry to each column by position: 0 hides the column, 1 shows it and lets
    ''' it fill the remaining width, and any other number shows it at that pixel width. For entries
    ''' {0, 1, 80}, column 0 is hidden, column 1 fills and column 2 becomes 80 wide. Resumed errors
    ''' let entries beyond the column count, or non-numeric entries, fail without stopping the loop.
    ''' </summary>
    Public Sub CCel_Size(ByRef DG As DataGridView, ByVal Width_List As ListBox)
        ' Resize all culmns of DataGrid........
        On Error Resume Next
        Dim ii As Integer
        For ii = 0 To Width_List.Items.Count - 1
            If Width_List.Items(ii) = 0 Then
                DG.Columns(ii).Visible = False
            Else
                If Width_List.Items(ii) <> 1 Then
                    DG.Columns(ii).Visible = True
                    DG.Columns(ii).Width = Width_List.Items(ii)
                Else
                    DG.Columns(ii).Visible = True
                    DG.Columns(ii).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Captures the 21 cells (columns 0 to 20) of the current row into the CardG_ variables, which
    ''' Cmd_Past writes back in the same order. Returns False without touching them when the grid
    ''' has no rows. Numeric columns pass through Val, so "12abc" becomes 12 and a blank becomes 0,
    ''' while text columns are copied as they are.
    ''' </summary>
    Public Function Cmd_Copy(ByRef DG As DataGridView, ByVal SDate As DateTimePicker) As Boolean
        ' Copy Line Transactions....
        On Error Resume Next
        If DG.RowCount = 0 Then Return False
        CardG_Stock = DG(0, DG.CurrentRow.Index).Value
        CardG_Group = DG(1, DG.CurrentRow.Index).Value
        CardG_Code = DG(2, DG.CurrentRow.Index).Value
        CardG_Name = DG(3, DG.CurrentRow.Index).Value
        CardG_Money = DG(4, DG.CurrentRow.Index).Value
        CardG_RMoney = DG(5, DG.CurrentRow.Index).Value
        CardG_Mensure = DG(6, DG.CurrentRow.Index).Value
        CardG_Color = DG(7, DG.CurrentRow.Index).Value
        CardG_Qty = Val(DG(8, DG.CurrentRow.Index).Value)
        CardG_Type = DG(9, DG.CurrentRow.Index).Value
        CardG_Daen = Val(DG(10, DG.CurrentRow.Index).Value)
        CardG_Maden = Val(DG(11, DG.CurrentRow.Index).Value)
        CardG_UPrice = Val(DG(12, DG.CurrentRow.Index).Value)
        CardG_Total = Val(DG(13, DG.CurrentRow.Index).Value)
        CardG_SolM = Val(DG(14, DG.CurrentRow.Index).Value)
        CardG_Note = DG(15, DG.CurrentRow.Index).Value
        ' A blank date cell falls back to the date picker's value, so the captured date is still
        ' formatted with R_Date; column 17 follows the same rule.
        If DG(16, DG.CurrentRow.Index).Value = "" Then
            CardG_Date1 = Format(SDate.Value, R_Date)
        Else
            CardG_Date1 = Format(DG(16, DG.CurrentRow.Index).Value, R_Date)
        End If
        If DG(17, DG.CurrentRow.Index).Value = "" Then
            CardG_Date2 = Format(SDate.Value, R_Date)
        Else
            CardG_Date2 = Format(DG(17, DG.CurrentRow.Index).Value, R_Date)
        End If
        CardG_NumNow = Val(DG(18, DG.CurrentRow.Index).Value)
        CardG_Stock1 = DG(19, DG.CurrentRow.Index).Value
        ' Column 20 is copied here without Val, while the SN4 layout converts its Kg column.
        CardG_Kg = DG(20, DG.CurrentRow.Index).Value
        Return True
    End Function
    ''' <summary>
    ''' Performs the same capture for the 15-column layout, where unit price, total and note sit at
    ''' 10 to 12 and the two dates at 13 and 14. Daen, Maden, SolM, NumNow, Stock1 and Kg are not
    ''' touched, so they keep values from any earlier copy made with another layout.
    ''' </summary>
    Public Function Cmd_Copy_SN3(ByRef DG As DataGridView, ByVal SDate As DateTimePicker) As Boolean
        ' Copy Line Transactions....
        On Error Resume Next
        If DG.RowCount = 0 Then Return False
        CardG_Stock = DG(0, DG.CurrentRow.Index).Value
        CardG_Group = DG(1, DG.CurrentRow.Index).Value
        CardG_Code = DG(2, DG.CurrentRow.Index).Value
        CardG_Name = DG(3, DG.CurrentRow.Index).Value
        CardG_Money = DG(4, DG.CurrentRow.Index).Value
        CardG_RMoney = DG(5, DG.CurrentRow.Index).Value
        CardG_Mensure = DG(6, DG.CurrentRow.Index).Value
        CardG_Color = DG(7, DG.CurrentRow.Index).Value
        CardG_Qty = Val(DG(8, DG.CurrentRow.Index).Value)
        CardG_Type = DG(9, DG.CurrentRow.Index).Value
        CardG_UPrice = Val(DG(10, DG.CurrentRow.Index).Value)
        CardG_Total = Val(DG(11, DG.CurrentRow.Index).Value)
        CardG_Note = DG(12, DG.CurrentRow.Index).Value
        If DG(13, DG.CurrentRow.Index).Value = "" Then
            CardG_Date1 = Format(SDate.Value, R_Date)
        Else
            CardG_Date1 = Format(DG(13, DG.CurrentRow.Index).Value, R_Date)
        End If
        If DG(14, DG.CurrentRow.Index).Value = "" Then
            CardG_Date2 = Format(SDate.Value, R_Date)
        Else
            CardG_Date2 = Format(DG(14, DG.CurrentRow.Index).Value, R_Date)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Performs the same capture for the 17-column layout. Stock1 and the note follow the type, the
    ''' dates sit at 12 and 13, and unit price, total and Kg follow at 14 to 16. Daen, Maden, SolM
    ''' and NumNow are left as they were.
    ''' </summary>
    Public Function Cmd_Copy_SN4(ByRef DG As DataGridView, ByVal SDate As DateTimePicker) As Boolean
        ' Copy Line Transactions....
        On Error Resume Next
        If DG.RowCount = 0 Then Return False
        CardG_Stock = DG(0, DG.CurrentRow.Index).Value
        CardG_Group = DG(1, DG.CurrentRow.Index).Value
        CardG_Code = DG(2, DG.CurrentRow.Index).Value
        CardG_Name = DG(3, DG.CurrentRow.Index).Value
        CardG_Money = DG(4, DG.CurrentRow.Index).Value
        CardG_RMoney = DG(5, DG.CurrentRow.Index).Value
        CardG_Mensure = DG(6, DG.CurrentRow.Index).Value
        CardG_Color = DG(7, DG.CurrentRow.Index).Value
        CardG_Qty = Val(DG(8, DG.CurrentRow.Index).Value)
        CardG_Type = DG(9, DG.CurrentRow.Index).Value
        CardG_Stock1 = DG(10, DG.CurrentRow.Index).Value
        CardG_Note = DG(11, DG.CurrentRow.Index).Value
        If DG(12, DG.CurrentRow.Index).Value = "" Then
            CardG_Date1 = Format(SDate.Value, R_Date)
        Else
            CardG_Date1 = Format(DG(12, DG.CurrentRow.Index).Value, R_Date)
        End If
        If DG(13, DG.CurrentRow.Index).Value = "" Then
            CardG_Date2 = Format(SDate.Value, R_Date)
        Else
            CardG_Date2 = Format(DG(13, DG.CurrentRow.Index).Value, R_Date)
        End If
        CardG_UPrice = Val(DG(14, DG.CurrentRow.Index).Value)
        CardG_Total = Val(DG(15, DG.CurrentRow.Index).Value)
        CardG_Kg = Val(DG(16, DG.CurrentRow.Index).Value)
        Return True
    End Function
    ''' <summary>
    ''' Copies first and only then blanks columns 0 to 20, so the values are captured before they
    ''' are erased; the row itself stays in the grid as an empty line. The result of Cmd_Copy is
    ''' ignored, but the row-count check above already covers its only False case.
    ''' </summary>
    Public Function Cmd_Cut(ByRef DG As DataGridView, ByVal Sdate As DateTimePicker) As Boolean
        ' Cut current Line Invenory....
        On Error Resume Next
        If DG.RowCount = 0 Then Return False
        Cmd_Copy(DG, Sdate)
        Dim ii As Integer
        For ii = 0 To 20
            DG(ii, DG.CurrentRow.Index).Value = ""
        Next ii
        Return True
    End Function
    ''' <summary>
    ''' The blanking range 0 to 14 matches the 15 columns that Cmd_Copy_SN3 captures.
    ''' </summary>
    Public Function Cmd_Cut_SN3(ByRef DG As DataGridView, ByVal Sdate As DateTimePicker) As Boolean
        ' Cut current Line Invenory....
        On Error Resume Next
        If DG.RowCount = 0 Then Return False
        Cmd_Copy_SN3(DG, Sdate)
        Dim ii As Integer
        For ii = 0 To 14
            DG(ii, DG.CurrentRow.Index).Value = ""
        Next ii
        Return True
    End Function
    ''' <summary>
    ''' Blanks columns 0 to 16, the 17 columns that Cmd_Copy_SN4 captures, after copying them.
    ''' </summary>
    Public Function Cmd_Cut_SN4(ByRef DG As DataGridView, ByVal Sdate As DateTimePicker) As Boolean
        ' Cut current Line Invenory....
        On Error Resume Next
        If DG.RowCount = 0 Then Return False
        Cmd_Copy_SN4(DG, Sdate)
        Dim ii As Integer
        For ii = 0 To 16
            DG(ii, DG.CurrentRow.Index).Value = ""
        Next ii
        Return True
    End Function
    ''' <summary>
    ''' Writes the CardG_ values into columns 0 to 20 in the order Cmd_Copy read them. With Ok True,
    ''' the user is asked how many lines to add, and each pass inserts a new row below the current
    ''' one and moves into it, so entering 3 with row 4 current yields new rows 5, 6 and 7. With Ok
    ''' False, the current row is overwritten once, with no prompt and no insert.
    ''' </summary>
    Public Function Cmd_Past(ByRef DG As DataGridView, ByVal Ok As Boolean) As Boolean
        ' Past Line transaction info to DataGrid.....
        On Error Resume Next
        Dim NoLines As Integer = 1
        ' Val of the reply sets the count: an empty reply or a cancelled box gives 0, so the loop
        ' body never runs, and "2.7" becomes 3 when stored in the Integer.
        If Ok = True Then NoLines = Val(InputBox(LMessage(20), STitle, "1"))
        Dim ii As Integer
        For ii = 1 To NoLines
            If Ok = True Then
                ' An empty grid has no current row, so the first line goes in at index 0 and
                ' becomes current there.
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                    DG.CurrentCell = DG.Rows(0).Cells(0)
                Else
                    DG.Rows.Insert(DG.CurrentRow.Index + 1)
                    ' Moving the current cell into the new row keeps the user's column and makes
                    ' the next pass insert below this new row.
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
                End If
            End If
            DG(0, DG.CurrentRow.Index).Value = CardG_Stock
            DG(1, DG.CurrentRow.Index).Value = CardG_Group
            DG(2, DG.CurrentRow.Index).Value = CardG_Code
            DG(3, DG.CurrentRow.Index).Value = CardG_Name
            DG(4, DG.CurrentRow.Index).Value = CardG_Money
            If Ok = True Then
                ' In prompting mode, the RMoney column goes through Ins_Num; if that yields an
                ' empty value, the copied value is kept. The result is stored back in
                ' CardG_RMoney, so the next inserted line starts from it.
                DG(5, DG.CurrentRow.Index).Value = Ins_Num(CardG_RMoney)
                If DG(5, DG.CurrentRow.Index).Value = "" Then DG(5, DG.CurrentRow.Index).Value = CardG_RMoney
                CardG_RMoney = DG(5, DG.CurrentRow.Index).Value
            Else
                DG(5, DG.CurrentRow.Index).Value = CardG_RMoney
            End If
            DG(6, DG.CurrentRow.Index).Value = CardG_Mensure
            DG(7, DG.CurrentRow.Index).Value = CardG_Color
            DG(8, DG.CurrentRow.Index).Value = CardG_Qty
            DG(9, DG.CurrentRow.Index).Value = CardG_Type
            DG(10, DG.CurrentRow.Index).Value = CardG_Daen
            DG(11, DG.CurrentRow.Index).Value = CardG_Maden
            DG(12, DG.CurrentRow.Index).Value = CardG_UPrice
            DG(13, DG.CurrentRow.Index).Value = CardG_Total
            DG(14, DG.CurrentRow.Index).Value = CardG_SolM
            DG(15, DG.CurrentRow.Index).Value = CardG_Note
            DG(16, DG.CurrentRow.Index).Value = CardG_Date1
            DG(17, DG.CurrentRow.Index).Value = CardG_Date2
            DG(18, DG.CurrentRow.Index).Value = CardG_NumNow
            DG(19, DG.CurrentRow.Index).Value = CardG_Stock1
            DG(20, DG.CurrentRow.Index).Value = CardG_Kg
        Next ii
        Return True
    End Function
    ''' <summary>
    ''' Follows the same paste flow as Cmd_Past but writes only the 15 columns of the Cmd_Copy_SN3
    ''' layout; the prompt, row insertion and RMoney handling behave the same way.
    ''' </summary>
    Public Function Cmd_Past_SN3(ByRef DG As DataGridView, ByVal Ok As Boolean) As Boolean
        ' Past Line transaction info to DataGrid.....
        On Error Resume Next
        Dim NoLines As Integer = 1
        If Ok = True Then NoLines = Val(InputBox(LMessage(20), STitle, "1"))
        Dim ii As Integer
        For ii = 1 To NoLines
            If Ok = True Then
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                    DG.CurrentCell = DG.Rows(0).Cells(0)
                Else
                    DG.Rows.Insert(DG.CurrentRow.Index + 1)
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
                End If
            End If
            DG(0, DG.CurrentRow.Index).Value = CardG_Stock
            DG(1, DG.CurrentRow.Index).Value = CardG_Group
            DG(2, DG.CurrentRow.Index).Value = CardG_Code
            DG(3, DG.CurrentRow.Index).Value = CardG_Name
            DG(4, DG.CurrentRow.Index).Value = CardG_Money
            If Ok = True Then
                DG(5, DG.CurrentRow.Index).Value = Ins_Num(CardG_RMoney)
                If DG(5, DG.CurrentRow.Index).Value = "" Then DG(5, DG.CurrentRow.Index).Value = CardG_RMoney
                CardG_RMoney = DG(5, DG.CurrentRow.Index).Value
            Else
                DG(5, DG.CurrentRow.Index).Value = CardG_RMoney
            End If
            DG(6, DG.CurrentRow.Index).Value = CardG_Mensure
            DG(7, DG.CurrentRow.Index).Value = CardG_Color
            DG(8, DG.CurrentRow.Index).Value = CardG_Qty
            DG(9, DG.CurrentRow.Index).Value = CardG_Type
            ' From column 10 on, the SN3 order differs from Cmd_Past: unit price and total follow
            ' the type directly, then come the note and the two dates.
            DG(10, DG.CurrentRow.Index).Value = CardG_UPrice
            DG(11, DG.CurrentRow.Index).Value = CardG_Total
            DG(12, DG.CurrentRow.Index).Value = CardG_Note
            DG(13, DG.CurrentRow.Index).Value = CardG_Date1
            DG(14, DG.CurrentRow.Index).Value = CardG_Date2
        Next ii
        Return True
    End Function
    ''' <summary>
    ''' Follows the same paste flow for the 17 columns of the Cmd_Copy_SN4 layout.
    ''' </summary>
    Public Function Cmd_Past_SN4(ByRef DG As DataGridView, ByVal Ok As Boolean) As Boolean
        ' Past Line transaction info to DataGrid.....
        On Error Resume Next
        Dim NoLines As Integer = 1
        If Ok = True Then NoLines = Val(InputBox(LMessage(20), STitle, "1"))
        Dim ii As Integer
        For ii = 1 To NoLines
            If Ok = True Then
                If DG.RowCount = 0 Then
                    DG.Rows.Insert(0)
                    DG.CurrentCell = DG.Rows(0).Cells(0)
                Else
                    DG.Rows.Insert(DG.CurrentRow.Index + 1)
                    DG.CurrentCell = DG.Rows(DG.CurrentRow.Index + 1).Cells(DG.CurrentCell.ColumnIndex)
                End If
            End If
            DG(0, DG.CurrentRow.Index).Value = CardG_Stock
            DG(1, DG.CurrentRow.Index).Value = CardG_Group
            DG(2, DG.CurrentRow.Index).Value = CardG_Code
            DG(3, DG.CurrentRow.Index).Value = CardG_Name
            DG(4, DG.CurrentRow.Index).Value = CardG_Money
            If Ok = True Then
                DG(5, DG.CurrentRow.Index).Value = Ins_Num(CardG_RMoney)
                If DG(5, DG.CurrentRow.Index).Value = "" Then DG(5, DG.CurrentRow.Index).Value = CardG_RMoney
                CardG_RMoney = DG(5, DG.CurrentRow.Index).Value
            Else
                DG(5, DG.CurrentRow.Index).Value = CardG_RMoney
            End If
            DG(6, DG.CurrentRow.Index).Value = CardG_Mensure
            DG(7, DG.CurrentRow.Index).Value = CardG_Color
            DG(8, DG.CurrentRow.Index).Value = CardG_Qty
            DG(9, DG.CurrentRow.Index).Value = CardG_Type
            ' Stock1 and the note come before the dates here, and unit price, total and Kg come
            ' last, matching where Cmd_Copy_SN4 read them.
            DG(10, DG.CurrentRow.Index).Value = CardG_Stock1
            DG(11, DG.CurrentRow.Index).Value = CardG_Note
            DG(12, DG.CurrentRow.Index).Value = CardG_Date1
            DG(13, DG.CurrentRow.Index).Value = CardG_Date2
            DG(14, DG.CurrentRow.Index).Value = CardG_UPrice
            DG(15, DG.CurrentRow.Index).Value = CardG_Total
            DG(16, DG.CurrentRow.Index).Value = CardG_Kg
        Next ii
        Return True
    End Function
#End Region
    ''' <summary>
    ''' Reverses a saved stock transfer numbered NumRec. It loads the header from Stock_F and the
    ''' lines from Stock_G in Num order, passes each line pair to a removal helper, then deletes the
    ''' lines from Stock_G and the linked Stock_D rows. Any error jumps to ErrHandler, which empties
    ''' DS and rethrows, so the caller sees the failure and the deletes after the failing step are
    ''' not reached.
    ''' </summary>
    Public Sub RemoveTransferItemsBalance(ByVal NumRec As Integer)
        '=================================================================================
        ' Delete Transfer  Items From StocksBalance  And accounts Balances..
        '=================================================================================
        On Error GoTo ErrHandler
        ' Zero or negative numbers mean there is no saved transfer, so nothing is read or deleted.
        If NumRec <= 0 Then Exit Sub 'If Not Available.
        '---------------------
        ' Stock.......
        '---------------------
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Num]", "Stock_G", DS)
        '================================================  Query Stores From  StoreG.
        '---------------------------------  Check if Moving is Send and Increase Quantity In Recipt Store and Reduce it From 'Item Stock.......
        For ii As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
            ' The loop works on pairs: row ii gives the code, quantity and first Stock, and row
            ' ii+1 supplies the second Stock argument. With four lines, the passes use rows 0 and
            ' 1, then rows 2 and 3. Users_Check(11) chooses the helper; the first is given the
            ' line's Type and the other its Serial, in the same argument position.
            If Users_Check(11) = True Then
                Call Remove_Moving_Items(DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(ii)("Code").ToString, DS.Tables("Stock_G").Rows(ii)("Stock").ToString, DS.Tables("Stock_G").Rows(ii + 1)("Stock").ToString, DS.Tables("Stock_G").Rows(ii)("Mensure").ToString, DS.Tables("Stock_G").Rows(ii)("Color").ToString, DS.Tables("Stock_G").Rows(ii)("Type").ToString, DS.Tables("Stock_G").Rows(ii)("Qty").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
            Else
                Call Remove_Moving_Items11(DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(ii)("Code").ToString, DS.Tables("Stock_G").Rows(ii)("Stock").ToString, DS.Tables("Stock_G").Rows(ii + 1)("Stock").ToString, DS.Tables("Stock_G").Rows(ii)("Mensure").ToString, DS.Tables("Stock_G").Rows(ii)("Color").ToString, DS.Tables("Stock_G").Rows(ii)("Serial").ToString, DS.Tables("Stock_G").Rows(ii)("Qty").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
            End If
            ' This extra step, together with Next, advances ii by two on each pass.
            ii += 1
        Next
        '-----------------------------  Delete Moving Transaction From Moving File
        Data_Delete("Stock_G", " Where [Number] = " & NumRec)
        ' Only Stock_D rows with a non-empty CodeB that point back through NumInv are removed; the
        ' Stock_F header row is not deleted here.
        Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        ' Clearing DS on success as well as in ErrHandler leaves the shared set empty for the next
        ' routine.
        DS.Clear()
        Exit Sub
ErrHandler:
        DS.Clear()
        Throw Err.GetException()
    End Sub
    ''' <summary>
    ''' Undoes the account postings of entries attached to document NumRec. Each ACC_E row with that
    ''' NumDoc and Type 0 names an entry Number, whose ACC_D header is then read. When the header's
    ''' SSend holds the status text tested below, each amount is reversed with Make_HR on both the
    ''' line's Code and the header's CodeD, and the entry's ACC_D, ACC_E and matching Stock_D rows
    ''' are then deleted. All errors are resumed, so a failing read or call is skipped and the loop
    ''' continues.
    ''' </summary>
    Public Sub RemoveVouchersBalance(ByVal NumRec As Integer)
        '=================================================================================
        ' Delete Voucher  From StocksBalance  And Accounts Balances..
        '=================================================================================
        On Error Resume Next
        If NumRec <= 0 Then Exit Sub 'If Not Available.
        ' Reduce Old invoice  From account balance.
        Read_To_DataSet("SELECT * FROM [ACC_E] Where [NumDoc] = " & NumRec & " And [Type] = 0", "ACC_E", DS)
        For ii As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
            ' tNumInv is a module-wide variable set here and used by the header query and the
            ' deletes that follow.
            tNumInv = DS.Tables("ACC_E").Rows(ii)("Number").ToString
            '------------------------------------------  Update Account Balance.....
            Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & tNumInv, "ACC_D", DS)
            ' An entry without a header is skipped entirely, including its deletes.
            If DS.Tables("ACC_D").Rows.Count > 0 Then
                If DS.Tables("ACC_D").Rows(0)("SSend").ToString = "مرحل" Then
                    ' A nonzero Maden is reversed by passing its negative, so 250 becomes -250,
                    ' with True for the line's Code and False for the header's CodeD. Otherwise,
                    ' Daen is reversed the same way with the two flags swapped.
                    If Val(DS.Tables("ACC_E").Rows(ii)("Maden").ToString) <> 0 Then
                        Call Make_HR(-Val(DS.Tables("ACC_E").Rows(ii)("Maden").ToString), Val(DS.Tables("ACC_E").Rows(ii)("SolM").ToString), DS.Tables("ACC_E").Rows(ii)("Money").ToString, True, DS.Tables("ACC_E").Rows(ii)("Code").ToString, DS.Tables("ACC_E").Rows(ii)("Number").ToString, DS.Tables("ACC_E").Rows(ii)("Date").ToString)
                        Call Make_HR(-Val(DS.Tables("ACC_E").Rows(ii)("Maden").ToString), Val(DS.Tables("ACC_E").Rows(ii)("SolM").ToString), DS.Tables("ACC_E").Rows(ii)("Money").ToString, False, DS.Tables("ACC_D").Rows(0)("CodeD").ToString, DS.Tables("ACC_E").Rows(ii)("Number").ToString, DS.Tables("ACC_E").Rows(ii)("Date").ToString)
                    Else
                        Call Make_HR(-Val(DS.Tables("ACC_E").Rows(ii)("Daen").ToString), Val(DS.Tables("ACC_E").Rows(ii)("SolM").ToString), DS.Tables("ACC_E").Rows(ii)("Money").ToString, False, DS.Tables("ACC_E").Rows(ii)("Code").ToString, DS.Tables("ACC_E").Rows(ii)("Number").ToString, DS.Tables("ACC_E").Rows(ii)("Date").ToString)
                        Call Make_HR(-Val(DS.Tables("ACC_E").Rows(ii)("Daen").ToString), Val(DS.Tables("ACC_E").Rows(ii)("SolM").ToString), DS.Tables("ACC_E").Rows(ii)("Money").ToString, True, DS.Tables("ACC_D").Rows(0)("CodeD").ToString, DS.Tables("ACC_E").Rows(ii)("Number").ToString, DS.Tables("ACC_E").Rows(ii)("Date").ToString)
                    End If
                End If
                '----------------------------------  Delete Old Account Transaction From Moving File
                Data_Delete("ACC_D", " Where [Number] = " & tNumInv)
                Data_Delete("ACC_E", " Where [Number] = " & tNumInv)
                '----------------------------------  Delete Old Stock Transaction From Moving File
                Data_Delete("Stock_D", " Where [NumInv] = 0 And [CodeA] = '' And [UPrice] = " & tNumInv)
            End If
            ' ACC_D is emptied on every pass so that the count check and Rows(0) on the next pass
            ' see only the header that pass reads.
            DS.Tables("ACC_D").Clear()
        Next
        ' This final clear is the only exit path, because errors never leave this routine.
        DS.Clear()
    End Sub
    ''' <summary>
    ''' Reverses a saved invoice NumRec together with its account entry NumQ and returns SolPay
    ''' reduced by the invoice's SolD. NumQ and ACC_D_NumB are ByRef outputs: NumQ becomes 0 when no
    ''' ACC_D header exists for it, and otherwise ACC_D_NumB receives that header's NumB. Errors
    ''' before the later switch to Resume Next empty DS and are rethrown.
    ''' </summary>
    Public Function RemoveItemsAndAccountsBalance(ByVal NumRec As Integer, ByRef NumQ As Integer, ByRef ACC_D_NumB As Integer, ByVal SolPay As Double) As Double
        '======================================================================
        ' Delete Invoice From StocksBalance  And Accounts Balances..
        '======================================================================
        On Error GoTo ErrHandler
        ' Without an invoice number, nothing is touched and SolPay comes back unchanged, as do
        ' NumQ and ACC_D_NumB.
        If NumRec <= 0 Then Return SolPay  'If Not Available.
        '----------------------
        'Check Accounts Balance.....
        Read_To_DataSet("SELECT * FROM [ACC_D] Where [Number] = " & NumQ, "ACC_D", DS)
        '-------------------------------------------------------------
        ' Reduce Old invoice  From Stocks Balance.....
        '-------------------------------------------------------------
        Read_To_DataSet("SELECT * FROM [Stock_F] Where [Number] = " & NumRec, "Stock_F", DS)
        ' The header is read before the lines because every helper call below takes invoice-wide
        ' values from Stock_F row 0 together with the line's own fields.
        Read_To_DataSet("SELECT * FROM [Stock_G] Where [Number] = " & NumRec & " Order By [Num]", "Stock_G", DS)
        '-------------
        For ii As Integer = 0 To DS.Tables("Stock_G").Rows.Count - 1
            '-------------
            ' For Invoice Details....
            If DS.Tables("Stock_G").Rows(ii)("TypeE").ToString = "" Then
                ' Lines with an empty TypeE go to the balance helpers; the others go to the gather
                ' helpers, which also take the line's Gather value but not Total, SolOther, SolH
                ' or SolRet. In each case, Users_Check(11) picks between the helper given Type and
                ' the one given Serial.
                If Users_Check(11) = True Then
                    Call Remove_Items_Balance(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Total").ToString, DS.Tables("Stock_F").Rows(0)("SolOther").ToString, DS.Tables("Stock_F").Rows(0)("SolH").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(ii)("Code").ToString, DS.Tables("Stock_G").Rows(ii)("Stock").ToString, DS.Tables("Stock_G").Rows(ii)("Mensure").ToString, DS.Tables("Stock_G").Rows(ii)("Color").ToString, DS.Tables("Stock_G").Rows(ii)("Type").ToString, DS.Tables("Stock_G").Rows(ii)("Qty").ToString, DS.Tables("Stock_G").Rows(ii)("Total").ToString, DS.Tables("Stock_G").Rows(ii)("SolRet").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                Else
                    Call Remove_Items_Balance11(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Total").ToString, DS.Tables("Stock_F").Rows(0)("SolOther").ToString, DS.Tables("Stock_F").Rows(0)("SolH").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(ii)("Code").ToString, DS.Tables("Stock_G").Rows(ii)("Stock").ToString, DS.Tables("Stock_G").Rows(ii)("Mensure").ToString, DS.Tables("Stock_G").Rows(ii)("Color").ToString, DS.Tables("Stock_G").Rows(ii)("Serial").ToString, DS.Tables("Stock_G").Rows(ii)("Qty").ToString, DS.Tables("Stock_G").Rows(ii)("Total").ToString, DS.Tables("Stock_G").Rows(ii)("SolRet").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                End If
            Else
                '------------------------------------------- For Field Gather.
                If Users_Check(11) = True Then
                    Call Remove_Items_Gather(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(ii)("Code").ToString, DS.Tables("Stock_G").Rows(ii)("Stock").ToString, DS.Tables("Stock_G").Rows(ii)("Mensure").ToString, DS.Tables("Stock_G").Rows(ii)("Color").ToString, DS.Tables("Stock_G").Rows(ii)("Type").ToString, DS.Tables("Stock_G").Rows(ii)("Qty").ToString, DS.Tables("Stock_G").Rows(ii)("Total").ToString, DS.Tables("Stock_G").Rows(ii)("Gather").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                Else
                    Call Remove_Items_Gather11(DS.Tables("Stock_F").Rows(0)("NoInv").ToString, DS.Tables("Stock_F").Rows(0)("Money").ToString, DS.Tables("Stock_F").Rows(0)("SolM").ToString, DS.Tables("Stock_F").Rows(0)("Send").ToString, DS.Tables("Stock_G").Rows(ii)("Code").ToString, DS.Tables("Stock_G").Rows(ii)("Stock").ToString, DS.Tables("Stock_G").Rows(ii)("Mensure").ToString, DS.Tables("Stock_G").Rows(ii)("Color").ToString, DS.Tables("Stock_G").Rows(ii)("Serial").ToString, DS.Tables("Stock_G").Rows(ii)("Qty").ToString, DS.Tables("Stock_G").Rows(ii)("Total").ToString, DS.Tables("Stock_G").Rows(ii)("Gather").ToString, DS.Tables("Stock_F").Rows(0)("Number").ToString, DS.Tables("Stock_F").Rows(0)("Pay").ToString)
                End If
            End If
        Next
        ' The lines are dropped from DS and the database only after every line has been reversed;
        ' an error inside the loop jumps to ErrHandler before these deletes run.
        DS.Tables("Stock_G").Clear()
        Data_Delete("Stock_G", " Where [Number] = " & NumRec)
        Data_Delete("Stock_D", " Where [CodeB] <> '' And [NumInv] <> 0 And [NumInv] = " & NumRec)
        '------------------------------------------------------
        '  Reduce  Account Balance .....
        '------------------------------------------------------
        If DS.Tables("Stock_F").Rows(0)("Send").ToString = True Then
            Read_To_DataSet("SELECT * FROM [ACC_E] Where [Number] = " & NumQ & " Order By [Num]", "ACC_E", DS)
            '------------------
            For ii As Integer = 0 To DS.Tables("ACC_E").Rows.Count - 1
                If Val(DS.Tables("ACC_E").Rows(ii)("Maden").ToString) <> 0 Then
                    Call Make_HR(-Val(DS.Tables("ACC_E").Rows(ii)("Maden").ToString), Val(DS.Tables("ACC_E").Rows(ii)("SolM").ToString), DS.Tables("ACC_E").Rows(ii)("Money").ToString, True, DS.Tables("ACC_E").Rows(ii)("Code").ToString, DS.Tables("ACC_E").Rows(ii)("Number").ToString, DS.Tables("ACC_E").Rows(ii)("Date").ToString)
                Else
                    Call Make_HR(-Val(DS.Tables("ACC_E").Rows(ii)("Daen").ToString), Val(DS.Tables("ACC_E").Rows(ii)("SolM").ToString), DS.Tables("ACC_E").Rows(ii)("Money").ToString, False, DS.Tables("ACC_E").Rows(ii)("Code").ToString, DS.Tables("ACC_E").Rows(ii)("Number").ToString, DS.Tables("ACC_E").Rows(ii)("Date").ToString)
                End If
            Next
            DS.Tables("ACC_E").Clear()
        End If
        ' From here on, errors are resumed instead of rethrown, so the output values, the ACC_E
        ' delete and the return still go ahead if a read fails.
        On Error Resume Next
        ' With no ACC_D header, NumQ becomes 0 and the ACC_E delete below uses that value;
        ' otherwise NumQ is kept and ACC_D_NumB is filled.
        If DS.Tables("ACC_D").Rows.Count = 0 Then NumQ = 0 Else ACC_D_NumB = DS.Tables("ACC_D").Rows(0)("NumB").ToString
        ' For example, SolPay 500 with a SolD of 120 gives 380; a blank SolD counts as 0 through
        ' Val.
        SolPay = SolPay - Val(DS.Tables("Stock_F").Rows(0)("SolD").ToString)
        DS.Tables("ACC_D").Clear()
        DS.Tables("Stock_F").Clear()
        '---------------------------------
        ' Delete Account Transaction From Moving File
        Data_Delete("ACC_E", " Where [Number] = " & NumQ)
        Return SolPay
' Reached only by an error raised before the switch to Resume Next: DS is emptied and the
' exception is rethrown, so no value is returned to the caller.
ErrHandler:
        DS.Clear()
        Throw Err.GetException()
    End Function
End Module
