''' <summary>
''' Shows an account statement read from temporary Jet tables whose names come from the shared
''' globals TTi and TTi1. There are three grids: the main grid DG, an optional earlier-period grid
''' OldDG, and a popup detail grid NewDG. On load the form sets the table names and sizes itself,
''' Get_Fields builds the column lists, and Flex_Ref fills the grids and the debit, credit and
''' balance labels. Clicking a flagged row loads that entry's detail lines into NewDG through
''' New_Ref. Index records the grid last clicked, and printing, Excel export and the report act on
''' that grid. Handlers hand values to other forms through module globals such as T_NumRec, tNumInv
''' and PassGo. Closing the form drops the temporary tables.
''' </summary>
Public Class FrmINE1
    ''' <summary>
    ''' Last-clicked grid: 0 is DG, 1 is OldDG, 2 is NewDG. P06, P09 and P12 choose their target by
    ''' it, and New_Ref reads it to pick the source table.
    ''' </summary>
    Dim Index As Byte = 0
    Dim DataSet1 As New DataSet
    Dim DataSet2 As New DataSet
    Dim DataSet3 As New DataSet
    Dim TableName As String = ""
    Dim TableName1 As String = ""
    ''' <summary>
    ''' W1 to W4 hold column positions found by Get_Fields: W1 for Serial, W2 for Qty, W3 for NoInv
    ''' and W4 for SNumInv. Flex_Ref and Open_Form use them to reach those columns by index.
    ''' </summary>
    Dim W1 As Integer
    Dim W2 As Integer
    Dim W3 As Integer
    Dim W4 As Integer
    Dim i As Integer
    ''' <summary>
    ''' Change in GroupBox1 width during a resize; every dependent control is widened or shifted by
    ''' this amount.
    ''' </summary>
    Dim Xi As Integer
    ''' <summary>
    ''' Copy of T_NumRec taken at load. Row clicks and dialogs overwrite T_NumRec later, so P10 and
    ''' P12 use this copy to get back the statement's own account number.
    ''' </summary>
    Dim NumCode As Integer
    ''' <summary>
    ''' Width_List, Field_List, Caption1_List and Caption2_List are parallel lists, so the same
    ''' index in each describes the same grid column.
    ''' </summary>
    Dim Width_List As New ListBox
    Dim Field_List As New ListBox
    ''' <summary>
    ''' SQL text concatenated directly after the first WHERE condition of every query. It starts
    ''' empty and is replaced only when the filter dialog reports PassGo.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' Column list placed between [Number] and [NumInv] in each grid query. It is also passed to
    ''' Read_Records together with the column lists.
    ''' </summary>
    Dim STable As String
    Dim LastCol As Integer
    Dim LastRow As Integer
    Dim Caption1_List As New ListBox
    Dim Caption2_List As New ListBox
    ''' <summary>
    ''' Shared adapter; each query builds a new one in its place before filling.
    ''' </summary>
    Dim DataRc As New OleDb.OleDbDataAdapter

    ''' <summary>
    ''' Rebuilds the four parallel column lists in the same order as the SELECT in Flex_Ref: Number,
    ''' the columns from Read_Records, NumInv, Code, and IsInvoice when it is selected. A list
    ''' position then matches a grid column index. The fixed columns get width 0, which hides them.
    ''' The loop then hides option-dependent columns by zeroing their width.
    ''' </summary>
    Private Sub Get_Fields()
        ' Any failing statement in this method is skipped and execution continues with the next
        ' one.
        On Error Resume Next
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()

        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 114)

        Field_List.Items.Add("NumInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        Field_List.Items.Add("Code")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' IsInvoice is added only under the same condition that makes Flex_Ref select [IsInvoice].
        ' This keeps the lists aligned with the grid, and it makes IsInvoice the last column,
        ' which the cell-click handlers test with ColumnCount - 1.
        If Checks(2) And Checks(3) Then
            Field_List.Items.Add("IsInvoice")
            Width_List.Items.Add("30")
            Caption1_List.Items.Add("#")
            Caption2_List.Items.Add("#")
        End If

        ' A width is only ever set to 0 here, never restored, so a column hidden by any one test
        ' stays hidden. For example, Stock with Checks(5) and Checks(2) true but Checks(3) also
        ' true ends at 0 from the last test.
        For i As Integer = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i)
                Case "CodeA", "NameA"
                    If Not Checks(14) Then Width_List.Items(i) = 0
                Case "SNumInv", "SNumDoc", "Cheque", "ChequeV", "Tdate"
                    If Not Checks(13) Then Width_List.Items(i) = 0
                    ' Remembers the SNumInv position; Open_Form reads it to decide which entry
                    ' form to open.
                    If Field_List.Items(i) = "SNumInv" Then W4 = i
                Case "Ccode", "Customer"
                    If Not Checks(1) Then Width_List.Items(i) = 0
                Case "SalesMan"
                    If Not Checks(6) Then Width_List.Items(i) = 0
                Case "Stock"
                    If Not Checks(5) Then Width_List.Items(i) = 0
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "SGroup"
                    If Not Checks(4) Then Width_List.Items(i) = 0
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Serial"
                    If Checks(3) Then Width_List.Items(i) = 0
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    ' With Users_Check(11) on, Serial also depends on Checks(9). Its position is
                    ' recorded either way because Flex_Ref reorders it by W1.
                    If Users_Check(11) Then
                        If Not Checks(9) Then Width_List.Items(i) = 0
                    End If
                    W1 = i
                Case "Mensure"
                    If Not Checks(7) Then Width_List.Items(i) = 0
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Color"
                    If Not Checks(8) Then Width_List.Items(i) = 0
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Discount"
                    If Not Users_Check(20) Then Width_List.Items(i) = 0
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "VAT"
                    If Not Users_Check(17) Then Width_List.Items(i) = 0
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Note"
                    If Not Checks(12) Then Width_List.Items(i) = 0
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Date1", "Date2"
                    If Not Checks(11) Then Width_List.Items(i) = 0
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                Case "Pay", "CodeI", "NameI", "Qty", "Type", "Uprice", "Total"
                    If Not Checks(2) Then Width_List.Items(i) = 0
                    If Checks(3) Then Width_List.Items(i) = 0
                    ' Records the Qty position for the display reordering in Flex_Ref.
                    If Field_List.Items(i) = "Qty" Then W2 = i
                ' NoInv has no width rule and keeps the width it got from Read_Records. Only its
                ' position is stored, for Open_Form.
                Case "NoInv"
                    W3 = i
            End Select
        Next i
    End Sub

    ''' <summary>
    ''' Get_Fields runs first so the column lists exist before Load calls Flex_Ref. Setting Width
    ''' and Height raises SizeChanged, which then lays out the inner controls.
    ''' </summary>
    Private Sub Auto_Size()
        On Error Resume Next
        Get_Fields()
        Me.Top = 20
        Me.Left = 20
        ' Leaves a 20-pixel margin on each side relative to the main window's toolbar width and
        ' height.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

    Private Sub FrmINE1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Derives the resize delta from GroupBox1's old and new widths. Example: old width 800,
        ' form now 1000, so the new width is 960 and Xi is 160. DG, NewDG, OldDG and SubTotal then
        ' widen by 160 and AMoney moves 160 to the right.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width = DG.Width + Xi
        NewDG.Width = NewDG.Width + Xi
        OldDG.Width = OldDG.Width + Xi
        AMoney.Left = AMoney.Left + Xi
        SubTotal.Width = SubTotal.Width + Xi
        ' DG fills the leftover height. When OldDG is shown, DG sits 10 pixels below it and the
        ' extra 10 pixels of gap explain the 72 instead of 62.
        If OldDG.Visible Then
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - OldDG.Height - 72
            DG.Top = OldDG.Top + OldDG.Height + 10
        Else
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        End If
        ' The three total labels split SubTotal's width equally. The Double result is rounded to
        ' an Integer width, so 1000 / 3 becomes 333.
        Maden.Width = SubTotal.Width / 3
        Daen.Width = SubTotal.Width / 3
        Rased.Width = SubTotal.Width / 3
    End Sub

    ''' <summary>
    ''' Buttons that work on rows are enabled only when DG has rows, and then only per the user's
    ''' permission flags.
    ''' </summary>
    Private Sub S_Enabled()
        On Error Resume Next
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(154)
            P09.Enabled = Users_CheckL(154)
            P10.Enabled = Users_CheckL(2)
            P12.Enabled = Users_CheckL(154)
        Else
            P12.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
        ' Runs after the If, so P08's state depends only on its permission and overrides the False
        ' set for an empty grid.
        P08.Enabled = Users_CheckL(0)
    End Sub

    ''' <summary>
    ''' Reloads OldDG (when visible) and DG from the temporary tables, applies captions and widths,
    ''' updates button states and recomputes the three total labels. Both grid tables live in
    ''' DataSet1 under their own table names.
    ''' </summary>
    Private Sub Flex_Ref()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        ' Clear empties every table in DataSet1. Without it, Fill would append the new rows to
        ' those left from the previous refresh.
        DataSet1.Clear()
        TempCon.Open()
        ' OldDG exists only when Checks(19) was true at load, so its table TableName1 is queried
        ' only then.
        If OldDG.Visible Then
            ' The grid is unbound before refilling so it does not react to the dataset while its
            ' rows are replaced.
            OldDG.DataBindings.Clear()
            OldDG.DataMember = ""
            OldDG.ClearSelection()
            OldDG.DataSource = Nothing
            ' In invoice-flag mode only rows with [Detail] = False are listed; their detail lines
            ' are shown on demand in NewDG. Otherwise every row with [Number] > 0 is listed.
            If Checks(2) And Checks(3) Then
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [Code], [IsInvoice] FROM [" & TableName1 & "] Where [Detail] = False" & TSFilter & " Order By [Number]", TempCon)
            Else
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [Code] FROM [" & TableName1 & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
            End If
            DataRc.Fill(DataSet1, TableName1)
            OldDG.DataSource = DataSet1
            OldDG.DataMember = TableName1
            Flex_Size_Caption(OldDG, Field_List, Caption2_List, Width_List)
            ' DisplayIndex moves the Serial and Qty columns on screen without changing their
            ' indexes. Code that reads cells by index, such as W3, W4 and the ColumnCount offsets,
            ' is unaffected.
            If Not Users_Check(11) Then
                OldDG.Columns(W1).DisplayIndex = W1 + 2
                OldDG.Columns(W2).DisplayIndex = W2 + 1
            End If
        End If
        DG.DataBindings.Clear()
        DG.DataMember = ""
        DG.ClearSelection()
        DG.DataSource = Nothing
        If Checks(2) And Checks(3) Then
            DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [Code], [IsInvoice] FROM [" & TableName & "] Where [Detail] = False" & TSFilter & " Order By [Number]", TempCon)
        Else
            DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [Code] FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
        End If
        DataRc.Fill(DataSet1, TableName)
        DG.DataSource = DataSet1
        DG.DataMember = TableName
        ' S_Enabled needs the freshly bound row count, so it runs after binding.
        S_Enabled()
        Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If Not Users_Check(11) Then
            DG.Columns(W1).DisplayIndex = W1 + 2
            DG.Columns(W2).DisplayIndex = W2 + 1
        End If
        If DG.RowCount > 0 Then
            ' The balance shown is the Rased and SRased of the last row. The rows are ordered by
            ' [Number], so this is the final running balance.
            Rased.Text = "Balance : " & Format(Val(DataSet1.Tables(TableName).Rows(DataSet1.Tables(TableName).Rows.Count - 1)("Rased").ToString), "0.00") & " " & DataSet1.Tables(TableName).Rows(DataSet1.Tables(TableName).Rows.Count - 1)("SRased").ToString
            ' Compared against the label text built in Load from tCodeR. For mixed currencies each
            ' amount is converted by [SolM] before summing, multiplied or divided according to
            ' Users_Check(33). Example: Maden 100 with SolM 4 gives 400 or 25.
            If SMoney.Text = "Currency Used : Different" Then
                If Users_Check(33) Then
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden] * [SolM]) AS SMaden, Sum([Daen] * [SolM]) AS SDaen FROM [" & TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                Else
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden] / [SolM]) AS SMaden, Sum([Daen] / [SolM]) AS SDaen FROM [" & TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                End If
            Else
                If Users_Check(33) Then
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden]) AS SMaden, Sum([Daen]) AS SDaen FROM [" & TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                Else
                    DataRc = New OleDb.OleDbDataAdapter("Select Sum([Maden]) AS SMaden, Sum([Daen]) AS SDaen FROM [" & TableName & "] Where [Number] > 0" & TSFilter, TempCon)
                    DataRc.Fill(DataSet2, TableName)
                End If
            End If
            ' A SUM over no rows returns NULL, whose string is empty, so Val gives 0. The sum is
            ' rounded to Users_Digits and then always shown with two decimals: 12.3456 with 3
            ' digits becomes 12.346 and is shown as "12.35".
            Maden.Text = "Debits Total : " & Format(Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("SMaden").ToString), Users_Digits), "0.00")
            Daen.Text = "Credits Total : " & Format(Math.Round(Val(DataSet2.Tables(TableName).Rows(0)("SDaen").ToString), Users_Digits), "0.00")
            ' DataSet2 is emptied so the next Fill does not append a second row after the old
            ' Rows(0).
            DataSet2.Clear()
        Else
            Rased.Text = "Balance : 0.00"
            Maden.Text = "Debits Total : 0.00"
            Daen.Text = "Credits Total : 0.00"
        End If
        ' The connection opened at the top is closed here. Because errors only skip lines, this
        ' line is still reached after a failed query.
        TempCon.Close()
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Loads the detail lines ([Detail] = True) of one entry into NewDG, matched on [NumInv] =
    ''' T_NumRec and [Code] = tNumInv. The cell-click handlers set those globals and run this method
    ''' before changing Index to 2. Index here still names the source grid: 1 reads TableName1,
    ''' anything else reads TableName.
    ''' </summary>
    Private Sub New_Ref()
        On Error Resume Next
        Cursor = Cursors.WaitCursor
        NewDG.DataBindings.Clear()
        TempCon.Open()
        NewDG.DataMember = ""
        NewDG.ClearSelection()
        NewDG.DataSource = Nothing
        DataSet3.Clear()
        If Index = 1 Then
            ' The two column orders differ in where Serial, Qty and Type fall. The header captions
            ' below are assigned by position and follow the same two orders.
            If Users_Check(11) Then
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], [Stock], SGroup , [CodeI], [NameI], [Serial], [Mensure], [Color], [Qty], [Type], [Discount], [VAT], [UPrice], [Total], [Note], [Date1], [Date2], [Detail] FROM [" & TableName1 & "] Where [NumInv] = " & T_NumRec & " And [Code] = " & tNumInv & " And [Detail] = True" & TSFilter & " Order By [Number]", TempCon)
            Else
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], [Stock], SGroup , [CodeI], [NameI], [Mensure], [Color], [Serial], [Type], [Qty], [Discount], [VAT], [UPrice], [Total], [Note], [Date1], [Date2], [Detail] FROM [" & TableName1 & "] Where [NumInv] = " & T_NumRec & " And [Code] = " & tNumInv & " And [Detail] = True" & TSFilter & " Order By [Number]", TempCon)
            End If
            DataRc.Fill(DataSet3, TableName1)
            NewDG.DataSource = DataSet3
            NewDG.DataMember = TableName1
        Else
            If Users_Check(11) Then
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], [Stock], SGroup , [CodeI], [NameI], [Serial], [Mensure], [Color], [Qty], [Type], [Discount], [VAT], [UPrice], [Total], [Note], [Date1], [Date2], [Detail] FROM [" & TableName & "] Where [NumInv] = " & T_NumRec & " And [Code] = " & tNumInv & " And [Detail] = True" & TSFilter & " Order By [Number]", TempCon)
            Else
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], [Stock], SGroup , [CodeI], [NameI], [Mensure], [Color], [Serial], [Type], [Qty], [Discount], [VAT], [UPrice], [Total], [Note], [Date1], [Date2], [Detail] FROM [" & TableName & "] Where [NumInv] = " & T_NumRec & " And [Code] = " & tNumInv & " And [Detail] = True" & TSFilter & " Order By [Number]", TempCon)
            End If
            DataRc.Fill(DataSet3, TableName)
            NewDG.DataSource = DataSet3
            NewDG.DataMember = TableName
        End If
        NewDG.Columns(1).HeaderText = "Warehouse"
        NewDG.Columns(2).HeaderText = "Group"
        NewDG.Columns(3).HeaderText = "Product Code"
        ' Code 9 entries get "Description" in column 4. Further down most product columns are
        ' hidden for them and prices, totals and notes are widened.
        If tNumInv = 9 Then
            NewDG.Columns(4).HeaderText = "Description"
        Else
            NewDG.Columns(4).HeaderText = "Product Name"
        End If
        If Users_Check(11) Then
            NewDG.Columns(5).HeaderText = "Serial No"
            NewDG.Columns(6).HeaderText = "Size"
            NewDG.Columns(7).HeaderText = "Color"
            NewDG.Columns(8).HeaderText = "Qty"
            NewDG.Columns(9).HeaderText = "Type"
        Else
            NewDG.Columns(5).HeaderText = "Size"
            NewDG.Columns(6).HeaderText = "Color"
            NewDG.Columns(7).HeaderText = "Qty"
            NewDG.Columns(8).HeaderText = "Conver sion"
            NewDG.Columns(9).HeaderText = "Equal"
        End If
        NewDG.Columns(10).HeaderText = "Discount"
        NewDG.Columns(11).HeaderText = "VAT"
        NewDG.Columns(12).HeaderText = "Unit Price"
        NewDG.Columns(13).HeaderText = "Total Amount"
        NewDG.Columns(14).HeaderText = "Notes"
        NewDG.Columns(15).HeaderText = "Date Of Production"
        NewDG.Columns(16).HeaderText = "Expiry Date"

        NewDG.Columns(0).Visible = False
        If Checks(5) And Not tNumInv = 9 Then
            NewDG.Columns(1).Width = 100
        Else
            NewDG.Columns(1).Visible = False
        End If
        If Checks(4) And Not tNumInv = 9 Then
            NewDG.Columns(2).Width = 100
        Else
            NewDG.Columns(2).Visible = False
        End If
        ' Single-line If...Else: the product code column is shown at width 100 except for code 9,
        ' where it is hidden.
        If Not tNumInv = 9 Then NewDG.Columns(3).Width = 100 Else NewDG.Columns(3).Visible = False
        If Users_Check(11) Then
            If Checks(9) And Not tNumInv = 9 Then NewDG.Columns(5).Width = 100 Else NewDG.Columns(5).Visible = False
            If Checks(7) And Not tNumInv = 9 Then NewDG.Columns(6).Width = 100 Else NewDG.Columns(6).Visible = False
            If Checks(8) And Not tNumInv = 9 Then NewDG.Columns(7).Width = 100 Else NewDG.Columns(7).Visible = False
            ' With Users_Check(11) on, columns 8 and 9 are Qty and Type. For code 9 only the
            ' quantity stays visible, widened.
            If Not tNumInv = 9 Then
                NewDG.Columns(8).Width = 70
                NewDG.Columns(9).Width = 60
            Else
                NewDG.Columns(8).Width = 100
                NewDG.Columns(9).Visible = False
            End If
        Else
            If Checks(7) And Not tNumInv = 9 Then NewDG.Columns(5).Width = 100 Else NewDG.Columns(5).Visible = False
            If Checks(8) And Not tNumInv = 9 Then NewDG.Columns(6).Width = 100 Else NewDG.Columns(6).Visible = False
            If Not tNumInv = 9 Then
                NewDG.Columns(7).Width = 70
            Else
                NewDG.Columns(7).Visible = False
            End If
            ' With Users_Check(11) off, column 8 is Type and column 9 is Qty, so code 9 keeps
            ' column 9 and hides column 8. This is the reverse of the other layout.
            If Not tNumInv = 9 Then
                NewDG.Columns(8).Width = 60
                NewDG.Columns(9).Width = 70
            Else
                NewDG.Columns(9).Width = 100
                NewDG.Columns(8).Visible = False
            End If
        End If
        If Users_Check(20) And Not tNumInv = 9 Then
            NewDG.Columns(10).Width = 60
        Else
            NewDG.Columns(10).Visible = False
        End If
        If Users_Check(17) And Not tNumInv = 9 Then NewDG.Columns(11).Width = 60 Else NewDG.Columns(11).Visible = False
        If Not tNumInv = 9 Then
            NewDG.Columns(12).Width = 80
            NewDG.Columns(13).Width = 80
        Else
            NewDG.Columns(12).Width = 100
            NewDG.Columns(13).Width = 110
        End If
        ' Notes are shown only when Checks(12) is on, and they are wider for code 9 entries.
        If Checks(12) And Not tNumInv = 9 Then
            NewDG.Columns(14).Width = 110
        Else
            If Checks(12) And tNumInv = 9 Then
                NewDG.Columns(14).Width = 150
            Else
                NewDG.Columns(14).Visible = False
            End If
        End If
        If Checks(11) And Not tNumInv = 9 Then
            NewDG.Columns(15).Width = 90
            NewDG.Columns(16).Width = 90
        Else
            NewDG.Columns(15).Visible = False
            NewDG.Columns(16).Visible = False
        End If

        ' Column 17 is the [Detail] flag used only for filtering; column 0 is [Number], hidden
        ' above.
        NewDG.Columns(17).Visible = False
        ' Product name or description takes up the remaining width.
        NewDG.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        TempCon.Close()
        Cursor = Cursors.Default
        NewDG.Focus()
    End Sub

    ''' <summary>
    ''' Escape closes the form. F5 hides the detail popup and refreshes the statement with the
    ''' current filter.
    ''' </summary>
    Private Sub FrmINE1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            NewDG.Visible = False
            Flex_Ref()
        End If
    End Sub

    ''' <summary>
    ''' Table names and the SMoney text must be set before Flex_Ref. The queries need the names, and
    ''' the currency comparison in Flex_Ref reads SMoney.Text.
    ''' </summary>
    Private Sub FrmINE1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        NewDG.Visible = False
        ' Checks(19) decides once, at load, whether the earlier table is shown. FormClosing and
        ' Flex_Ref test OldDG.Visible to know whether TableName1 is in use.
        OldDG.Visible = Checks(19)
        TSFilter = ""
        TableName = TTi
        TableName1 = TTi1
        Auto_Size()
        SMoney.Text = SMoney.Text & tCodeR
        AMoney.Text = AMoney.Text & tMoney
        ' Captured before any click or dialog can change T_NumRec.
        NumCode = T_NumRec
        Flex_Ref()
        SName.Text = SName.Text & tCode & " - " & tName
        Me.Text = "Supplier Statement - From " & F_Date & " To " & T_Date
    End Sub

    Private Sub FrmINE1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' State 1 is the ADO open state, so a connection left open on another database is closed
        ' before reopening on Temp.mdb.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("Drop table [" & TableName & "]")
        ' TableName1 is dropped only when OldDG was shown, matching the condition under which
        ' Flex_Ref used it.
        If OldDG.Visible Then dbTemp.Execute("Drop table [" & TableName1 & "]")
        dbTemp.Close()
        DataSet1.Clear()
        DataSet3.Clear()
    End Sub

    Private Sub P01_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub

    Private Sub P02_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P02.Click
        ' Sets the shared T_NumRec to 114, the same value Get_Fields passes to Read_Records,
        ' before showing the filter dialog. NumCode still holds the account number.
        T_NumRec = 114
        NewDG.Visible() = False
        FrmFilterE.ShowDialog(Me)
        ' The new filter is taken and the grids reloaded only when the dialog reports PassGo.
        If PassGo Then
            TSFilter = SFilter
            Flex_Ref()
        End If
    End Sub

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are globals read by the printer class. Only the main grid carries the
        ' totals footer.
        Header = "Statement For " & SName.Text & " - From " & F_Date & " To " & T_Date
        If Index = 0 Then
            Footer = Maden.Text & "   " & Daen.Text & "   " & Rased.Text
            ClassPrinterE.Print_DataGridView(DG)
        ElseIf Index = 1 Then
            Footer = ""
            ClassPrinterE.Print_DataGridView(OldDG)
        ElseIf Index = 2 Then
            Footer = ""
            ClassPrinterE.Print_DataGridView(NewDG)
        End If
    End Sub

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        NewDG.Visible() = False
        Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        ' After the column-setup dialog, the column lists are rebuilt before the refresh, so new
        ' widths and captions apply to the requery.
        T_NumRec = 114
        NewDG.Visible() = False
        FrmFixedE.ShowDialog(Me)
        If PassGo Then
            Get_Fields()
            Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        If Index = 0 Then
            ExpExcelE.DG = DG
            ExpExcelE.ShowDialog(Me)
        ElseIf Index = 1 Then
            ExpExcelE.DG = OldDG
            ExpExcelE.ShowDialog(Me)
        ElseIf Index = 2 Then
            ExpExcelE.DG = NewDG
            ExpExcelE.ShowDialog(Me)
        End If
    End Sub

    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        On Error Resume Next
        Dim PP As New FrmANE1
        ' T_NumRec is restored from NumCode because row clicks may have left another record number
        ' in it. Users_Check(10) chooses a modeless or a modal window.
        New_Edit(0) = Users_CheckL(2)
        T_NumRec = NumCode
        GSearch(0) = ""
        If Users_Check(10) Then PP.Show(Me) Else PP.ShowDialog(Me)
    End Sub

    ''' <summary>
    ''' Builds report data in Report.mdb. It empties ACC_A, [Save] and FrmAN2, then writes one
    ''' [Save] row with the period and the label texts. It copies this account's ACC_A row and
    ''' inserts the active grid's table rows into FrmAN2. Finally it reloads all three through
    ''' ReportCon and prints layout 112 or 113.
    ''' </summary>
    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next
        Dim DataSetT As New DataSet
        Dim RecordsT As New ADODB.Recordset

        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From ACC_A")
        dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmAN2")
        ' The summary row is added only when Open_Rec returns 0.
        If Open_Rec(dbTemp, RecordsT, "Select * From [Save]") = 0 Then
            RecordsT.AddNew()
            RecordsT.Fields("FDate").Value = F_Date
            RecordsT.Fields("TDate").Value = T_Date
            RecordsT.Fields("SMoney").Value = SMoney.Text
            RecordsT.Fields("AMoney").Value = AMoney.Text
            RecordsT.Fields("SName").Value = SName.Text
            RecordsT.Fields("Text01").Value = Maden.Text
            RecordsT.Fields("Text02").Value = Daen.Text
            RecordsT.Fields("Text03").Value = Rased.Text
            RecordsT.Update()
        End If
        ' If no ACC_A row matches NumCode, each Rows(0) read fails and is skipped. Update then
        ' still runs on a row with only Number set.
        Read_To_DataSet("SELECT * FROM [ACC_A] Where [Number] = " & NumCode, "ACC_A", DataSetT)
        If Open_Rec(dbTemp, RecordsT, "Select * From ACC_A") = 0 Then
            RecordsT.AddNew()
            RecordsT.Fields("Number").Value = NumCode
            RecordsT.Fields("Code").Value = DataSetT.Tables("ACC_A").Rows(0)("Code").ToString
            RecordsT.Fields("Name").Value = DataSetT.Tables("ACC_A").Rows(0)("Name").ToString
            RecordsT.Fields("CodeR").Value = DataSetT.Tables("ACC_A").Rows(0)("CodeR").ToString
            RecordsT.Fields("NameR").Value = DataSetT.Tables("ACC_A").Rows(0)("NameR").ToString
            RecordsT.Fields("Mos").Value = DataSetT.Tables("ACC_A").Rows(0)("Mos").ToString
            RecordsT.Fields("NoName").Value = DataSetT.Tables("ACC_A").Rows(0)("NoName").ToString
            RecordsT.Fields("SNoName").Value = DataSetT.Tables("ACC_A").Rows(0)("SNoName").ToString
            RecordsT.Fields("SNoNameE").Value = DataSetT.Tables("ACC_A").Rows(0)("SNoNameE").ToString
            RecordsT.Fields("NameKh").Value = DataSetT.Tables("ACC_A").Rows(0)("NameKh").ToString
            RecordsT.Fields("NameKhE").Value = DataSetT.Tables("ACC_A").Rows(0)("NameKhE").ToString
            RecordsT.Fields("Maden").Value = DataSetT.Tables("ACC_A").Rows(0)("Maden").ToString
            RecordsT.Fields("Daen").Value = DataSetT.Tables("ACC_A").Rows(0)("Daen").ToString
            RecordsT.Fields("Sol").Value = DataSetT.Tables("ACC_A").Rows(0)("Sol").ToString
            RecordsT.Fields("Bak").Value = DataSetT.Tables("ACC_A").Rows(0)("Bak").ToString
            RecordsT.Fields("Rased").Value = DataSetT.Tables("ACC_A").Rows(0)("Rased").ToString
            RecordsT.Fields("SRased").Value = DataSetT.Tables("ACC_A").Rows(0)("SRased").ToString
            RecordsT.Fields("SRasedE").Value = DataSetT.Tables("ACC_A").Rows(0)("SRasedE").ToString
            RecordsT.Fields("Money").Value = DataSetT.Tables("ACC_A").Rows(0)("Money").ToString
            RecordsT.Fields("RMoney").Value = DataSetT.Tables("ACC_A").Rows(0)("RMoney").ToString
            RecordsT.Fields("Kind").Value = DataSetT.Tables("ACC_A").Rows(0)("Kind").ToString
            RecordsT.Fields("KindE").Value = DataSetT.Tables("ACC_A").Rows(0)("KindE").ToString
            RecordsT.Fields("KindR").Value = DataSetT.Tables("ACC_A").Rows(0)("KindR").ToString
            RecordsT.Fields("Note").Value = DataSetT.Tables("ACC_A").Rows(0)("Note").ToString
            RecordsT.Fields("Nationality").Value = DataSetT.Tables("ACC_A").Rows(0)("Nationality").ToString
            RecordsT.Fields("Phone1").Value = DataSetT.Tables("ACC_A").Rows(0)("Phone1").ToString
            RecordsT.Fields("Phone2").Value = DataSetT.Tables("ACC_A").Rows(0)("Phone2").ToString
            RecordsT.Fields("Phone3").Value = DataSetT.Tables("ACC_A").Rows(0)("Phone3").ToString
            RecordsT.Fields("Fax").Value = DataSetT.Tables("ACC_A").Rows(0)("Fax").ToString
            RecordsT.Fields("Identity").Value = DataSetT.Tables("ACC_A").Rows(0)("Identity").ToString
            RecordsT.Fields("EMail").Value = DataSetT.Tables("ACC_A").Rows(0)("EMail").ToString
            RecordsT.Fields("Web").Value = DataSetT.Tables("ACC_A").Rows(0)("Web").ToString
            RecordsT.Fields("Addr1").Value = DataSetT.Tables("ACC_A").Rows(0)("Addr1").ToString
            RecordsT.Fields("Addr2").Value = DataSetT.Tables("ACC_A").Rows(0)("Addr2").ToString
            RecordsT.Fields("Addr3").Value = DataSetT.Tables("ACC_A").Rows(0)("Addr3").ToString
            RecordsT.Fields("Addr4").Value = DataSetT.Tables("ACC_A").Rows(0)("Addr4").ToString
            RecordsT.Fields("Addr5").Value = DataSetT.Tables("ACC_A").Rows(0)("Addr5").ToString
            RecordsT.Fields("Addr6").Value = DataSetT.Tables("ACC_A").Rows(0)("Addr6").ToString
            RecordsT.Fields("TSale").Value = DataSetT.Tables("ACC_A").Rows(0)("TSale").ToString
            RecordsT.Fields("TSaleE").Value = DataSetT.Tables("ACC_A").Rows(0)("TSaleE").ToString
            RecordsT.Fields("Discount").Value = DataSetT.Tables("ACC_A").Rows(0)("Discount").ToString
            RecordsT.Fields("Gift").Value = DataSetT.Tables("ACC_A").Rows(0)("Gift").ToString
            RecordsT.Fields("TPay").Value = DataSetT.Tables("ACC_A").Rows(0)("TPay").ToString
            RecordsT.Fields("TPayE").Value = DataSetT.Tables("ACC_A").Rows(0)("TPayE").ToString
            RecordsT.Fields("Day").Value = DataSetT.Tables("ACC_A").Rows(0)("Day").ToString
            RecordsT.Fields("PayPer").Value = DataSetT.Tables("ACC_A").Rows(0)("PayPer").ToString
            RecordsT.Update()
        End If
        RecordsT.Close()
        DataSetT.Clear()
        dbTemp.Close()
        ' The insert runs from Temp.mdb and targets Report.mdb through the IN clause, so rows move
        ' between the two files without being read into memory.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        ' Index 1 exports OldDG's table; index 0 or 2 exports TableName. The WHERE uses [Number] >
        ' 0 and no [Detail] test, so header and detail rows are both copied.
        If Index = 1 Then
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TableName1 & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        Else
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        End If
        dbTemp.Close()
        ReportCon.Open()
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM ACC_A", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_A")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [FrmAN2]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "FrmAN2")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")
        ReportCon.Close()
        If Checks(2) = False Then
            ClassReportE.Print_Crystal(DataReportSet, 112, False)
        Else
            ClassReportE.Print_Crystal(DataReportSet, 113, False)
        End If
        ' Emptied so the next report does not append to these rows.
        DataReportSet.Clear()
    End Sub
    ''' <summary>
    ''' Opens the entry form for DG's current row. Code and record number are read from the last
    ''' columns, shifted by one when IsInvoice is the final column. For Code 2 an empty SNumInv cell
    ''' chooses between two forms. For Code 7 a form opens only when NoInv reads "Products In".
    ''' Other codes open nothing.
    ''' </summary>
    Private Sub Open_Form()
        On Error Resume Next
        If Checks(2) And Checks(3) Then
            tNumInv = DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value
            T_NumRec = DG(DG.ColumnCount - 3, DG.CurrentRow.Index).Value
        Else
            tNumInv = DG(DG.ColumnCount - 1, DG.CurrentRow.Index).Value
            T_NumRec = DG(DG.ColumnCount - 2, DG.CurrentRow.Index).Value
        End If
        tNoInv = DG(W3, DG.CurrentRow.Index).Value
        Select Case tNumInv
            Case 2
                If (DG(W4, DG.CurrentRow.Index).Value = "") Then
                    Dim PP As New FrmQNE1
                    Is_Save(12) = False
                    New_Edit(12) = Users_CheckL(32)
                    If Users_Check(10) Then PP.Show(Me) Else PP.ShowDialog(Me)
                Else
                    Dim PP As New FrmQNE2
                    Is_Save(21) = False
                    New_Edit(21) = Users_CheckL(22)
                    If Users_Check(10) Then PP.Show(Me) Else PP.ShowDialog(Me)
                End If
            Case 7
                If tNoInv = "Products In" Then
                    Dim PP As New FrmSNE14
                    New_Edit(13) = Users_CheckL(52)
                    Is_Save(13) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then PP.Show(Me) Else PP.ShowDialog(Me)
                End If
        End Select
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key keeps Enter from moving to the next row, so CurrentRow is still
            ' the row the user pressed it on.
            e.SuppressKeyPress = True
            Open_Form()
        End If
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Open_Form()
    End Sub

    Private Sub DG_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        ' Index is set to 0 before New_Ref runs so the detail query reads TableName. It becomes 2
        ' only after the popup has loaded.
        Index = 0
        NewDG.Visible() = False
        ' Reacts only to a data row (not the header) in the last column, and only when that column
        ' is IsInvoice. The nested If reads the cell only after these tests pass.
        If e.RowIndex >= 0 And e.ColumnIndex = DG.ColumnCount - 1 And Checks(2) And Checks(3) Then
            If DG(DG.ColumnCount - 1, e.RowIndex).Value Then
                Dim dgrCurr As DataGridViewCell = DG.CurrentCell
                Dim RCell As System.Drawing.Rectangle = DG.GetCellDisplayRectangle(dgrCurr.ColumnIndex, dgrCurr.RowIndex, True)
                ' Places the popup just below the clicked cell, or pulls it up so its bottom lines
                ' up with DG's bottom. Example: DG.Top 100, height 400, popup height 150, cell top
                ' 350 and height 22 give Top 472 and bottom 622. That is past 500, so Top becomes
                ' 350.
                NewDG.Top = RCell.Top + DG.Top + RCell.Height
                If NewDG.Bottom > DG.Bottom Then NewDG.Top = DG.Top + DG.Height - NewDG.Height
                tNumInv = DG(DG.ColumnCount - 2, e.RowIndex).Value
                T_NumRec = DG(DG.ColumnCount - 3, e.RowIndex).Value
                NewDG.Visible() = True
                New_Ref()
                Index = 2
            End If
        End If
    End Sub

    Private Sub OldDG_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles OldDG.CellClick
        Index = 1
        NewDG.Visible() = False
        ' Same flow as DG_CellClick, but Index 1 makes New_Ref read TableName1. The popup is still
        ' clamped to DG's bottom edge.
        If e.RowIndex >= 0 And e.ColumnIndex = OldDG.ColumnCount - 1 And Checks(2) And Checks(3) Then
            If OldDG(OldDG.ColumnCount - 1, e.RowIndex).Value Then
                Dim dgrCurr As DataGridViewCell = OldDG.CurrentCell
                Dim RCell As System.Drawing.Rectangle = OldDG.GetCellDisplayRectangle(dgrCurr.ColumnIndex, dgrCurr.RowIndex, True)
                NewDG.Top = RCell.Top + OldDG.Top + RCell.Height
                If NewDG.Bottom > DG.Bottom Then NewDG.Top = DG.Top + DG.Height - NewDG.Height
                tNumInv = OldDG(OldDG.ColumnCount - 2, e.RowIndex).Value
                T_NumRec = OldDG(OldDG.ColumnCount - 3, e.RowIndex).Value
                NewDG.Visible() = True
                New_Ref()
                Index = 2
            End If
        End If
    End Sub

    Private Sub NewDG_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles NewDG.CellClick
        Index = 2
    End Sub

    ''' <summary>
    ''' One handler serves both grids and reapplies the same alternating row colours on each
    ''' formatting event.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting, OldDG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.PaleTurquoise
        OldDG.DefaultCellStyle.BackColor = Color.PaleTurquoise
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        OldDG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
    ''' <summary>
    ''' The detail popup uses yellow rows so it stands apart from the grid under it.
    ''' </summary>
    Private Sub NewDG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles NewDG.CellFormatting
        NewDG.DefaultCellStyle.BackColor = Color.Yellow
        NewDG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub
End Class
