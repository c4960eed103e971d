''' <summary>
''' The form shows rows from a temporary table named by TTi in grid DG, optionally with a second
''' table named by TTi1 in OldDG above it, plus debit, credit and balance labels. On load it copies
''' shared values into fields, builds four parallel column lists through Auto_Size and Get_Fields,
''' and fills DataSet1 through Flex_Ref on TempCon; F5, P07 and the filter and column dialogs run
''' Flex_Ref again. Clicking a flagged last-column cell shows NewDG under that row, filled by
''' New_Ref from rows whose Detail is True. Index records which grid was last used, so printing,
''' export and the report act on that grid. Closing the form drops the temporary tables.
''' </summary>
Public Class FrmINA1
    Inherits System.Windows.Forms.Form

#Region "   Define Variables And Function"

    ''' <summary>
    ''' Index is 0 after a click on DG and 1 after a click on OldDG. It becomes 2 once NewDG is
    ''' shown or clicked. New_Ref, P06, P09 and P12 branch on it, and New_Ref reads it before the
    ''' click handlers set it to 2.
    ''' </summary>
    Dim Index As Byte = 0
    ''' <summary>
    ''' DataSet1 holds both grid tables, keyed by TableName and TableName1, and Flex_Ref empties the
    ''' whole set before refilling either one.
    ''' </summary>
    Dim DataSet1 As New DataSet
    ''' <summary>
    ''' DataSet2 only ever holds the one-row sum query. Flex_Ref clears it right after reading, so
    ''' Rows(0) is always the newest sum.
    ''' </summary>
    Dim DataSet2 As New DataSet
    ''' <summary>
    ''' DataSet3 holds the detail rows bound to NewDG. New_Ref refills it on each call.
    ''' </summary>
    Dim DataSet3 As New DataSet
    ''' <summary>
    ''' TableName is copied from TTi at load and names DG's source table. FormClosing drops this
    ''' table.
    ''' </summary>
    Dim TableName As String = ""
    ''' <summary>
    ''' TableName1 is copied from TTi1 and is used only while OldDG is visible, both for queries and
    ''' for the drop on close.
    ''' </summary>
    Dim TableName1 As String = ""
    ''' <summary>
    ''' These fields hold column positions found by Get_Fields: W1 is Serial, W2 is Qty, W3 is NoInv
    ''' and W4 is SNumInv. A field absent from the list leaves its earlier value, which starts at 0.
    ''' </summary>
    Dim W1 As Integer, W2 As Integer, W3 As Integer, W4 As Integer
    ''' <summary>
    ''' NumCode keeps the T_NumRec value seen at load, because later clicks, P02 and P08 overwrite
    ''' T_NumRec. P10 and P12 use NumCode instead.
    ''' </summary>
    Dim i As Integer, Xi As Integer, NumCode As Integer
    ''' <summary>
    ''' The four ListBoxes act as parallel lists: entry i of each describes the same grid column, as
    ''' name, width, fixed caption and shown caption.
    ''' </summary>
    Dim Width_List As New ListBox   'For New Type
    Dim Field_List As New ListBox   'For New Type
    ''' <summary>
    ''' TSFilter is appended directly after each WHERE condition, so any non-empty value must
    ''' continue that clause. It is empty at load and replaced from SFilter by P02.
    ''' </summary>
    Dim TSFilter As String
    ''' <summary>
    ''' STable is spliced as-is between [Number] and [NumInv] in every header query. It is also
    ''' passed to Read_Records to name the middle columns.
    ''' </summary>
    Dim STable As String
    Dim LastCol As Integer
    Dim LastRow As Integer
    Dim Caption1_List As New ListBox   'For Fix Caption
    Dim Caption2_List As New ListBox   'For New Caption
    ''' <summary>
    ''' DataRc is a single adapter field that each query in the form replaces before filling.
    ''' </summary>
    Dim DataRc As New OleDb.OleDbDataAdapter

#End Region

#Region "   Auto Size"

    'Start Get Field for Flex Grid 
    Private Sub Get_Fields()
        ' Errors are ignored, so a failed Read_Records still leaves the lists holding whatever
        ' entries were added.
        On Error Resume Next

        ' All four lists are cleared first, because P08 calls this method again and the entries
        ' must not pile up.
        Field_List.Items.Clear()
        Width_List.Items.Clear()
        Caption1_List.Items.Clear()
        Caption2_List.Items.Clear()
        ' The entries follow the SELECT order used by Flex_Ref: Number, the STable columns,
        ' NumInv, Code, then IsInvoice. This keeps list index i equal to grid column i. Number
        ' gets width 0, which hides it.
        Field_List.Items.Add("Number")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")

        ' Read_Records adds the middle columns to all four lists in one call.
        Read_Records(STable, Field_List, Caption1_List, Caption2_List, Width_List, 14)
        ' NumInv and Code stay hidden at width 0. Open_Form and the click handlers find them by
        ' counting back from the last column.
        Field_List.Items.Add("NumInv")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        Field_List.Items.Add("Code")
        Width_List.Items.Add("0")
        Caption1_List.Items.Add("")
        Caption2_List.Items.Add("")
        'Fix Fields
        If Checks(2) And Checks(3) Then
            Field_List.Items.Add("IsInvoice")
            Width_List.Items.Add("30")
            Caption1_List.Items.Add("#")
            Caption2_List.Items.Add("#")
        End If

        ' The loop zeroes the widths of columns to hide. Each case applies several conditions in
        ' turn, so one failing condition is enough to hide the column. For example, Stock stays
        ' visible only with Checks(5) and Checks(2) set and Checks(3) clear.
        For i = 0 To Field_List.Items.Count - 1
            Select Case Field_List.Items(i)
                Case "CodeA", "NameA"
                    If Not Checks(14) Then Width_List.Items(i) = 0
                Case "SNumInv", "SNumDoc", "Cheque", "ChequeV", "Tdate"
                    If Not Checks(13) Then Width_List.Items(i) = 0
                    ' W4 records the SNumInv column even when it is hidden. Open_Form uses it to
                    ' choose which form to open.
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
                    ' With Users_Check(11) set, Serial also needs Checks(9) to stay visible. W1 is
                    ' recorded whether or not the column is shown.
                    If Users_Check(11) Then If Not Checks(9) Then Width_List.Items(i) = 0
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
                    ' W2 records the Qty column, which Flex_Ref moves in display order when
                    ' Users_Check(11) is clear.
                    If Field_List.Items(i) = "Qty" Then W2 = i
                Case "NoInv"
                    ' W3 records the NoInv column, whose value Open_Form copies into tNoInv.
                    W3 = i
            End Select
        Next 'i
    End Sub 'Get_Fields
    'End Save Field for Flex Grid 

    Private Sub Auto_Size()
        On Error Resume Next
        ' The column lists are built before the form is sized, so they are ready when Load calls
        ' Flex_Ref.
        Call Get_Fields()
        Me.Top = 20
        Me.Left = 20
        ' The width follows FrmMain's ToolStrip1 minus 40, which leaves 20 pixels each side to
        ' match Left = 20.
        Me.Width = FrmMain.ToolStrip1.Width - 40
        Me.Height = FrmMain.Height - 40
    End Sub

#End Region

#Region "   Control Event"

    Private Sub FrmINA1_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        On Error Resume Next
        ' Xi becomes the change in GroupBox1's width. For example, if GroupBox1 was 800 wide and
        ' the form grows to 1000, the box becomes 960 and Xi = 160. The grids then widen by 160
        ' and SName and SMoney shift right by 160.
        Xi = GroupBox1.Width
        GroupBox1.Width = Me.Width - 40
        Xi = GroupBox1.Width - Xi
        DG.Width += Xi
        NewDG.Width += Xi
        OldDG.Width += Xi
        SName.Left += Xi
        SMoney.Left += Xi
        SubTotal.Width += Xi
        ' When OldDG is visible, DG sits 10 pixels below it. That gap is why the height constant
        ' is 72 here rather than 62.
        If OldDG.Visible Then
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - OldDG.Height - 72
            DG.Top = OldDG.Top + OldDG.Height + 10
        Else
            DG.Height = Me.Height - ToolStrip1.Height - GroupBox1.Height - SubTotal.Height - 62
        End If
        ' The three total labels split SubTotal's width equally. A width of 900 gives each label
        ' 300.
        Maden.Width = SubTotal.Width / 3
        Daen.Width = SubTotal.Width / 3
        Rased.Width = SubTotal.Width / 3
    End Sub

    Private Sub S_Enabled()
        On Error Resume Next
        ' With rows present, P06, P09 and P12 follow Users_CheckL(554) and P10 follows
        ' Users_CheckL(2). With an empty grid they are all disabled.
        If DG.RowCount > 0 Then
            P06.Enabled = Users_CheckL(554)
            P09.Enabled = Users_CheckL(554)
            P10.Enabled = Users_CheckL(2)
            P12.Enabled = Users_CheckL(554)
        Else
            P12.Enabled = False
            P06.Enabled = False
            P08.Enabled = False
            P09.Enabled = False
            P10.Enabled = False
        End If
        ' P08 is set after the If block, so its state depends only on Users_CheckL(0) and
        ' overrides the False set in the empty branch.
        P08.Enabled = Users_CheckL(0)
    End Sub

#End Region

#Region "   Refurbish"

    'Start Refresh
    Private Sub Flex_Ref()
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        ' Clearing DataSet1 empties the rows of both grid tables, so OldDG and DG are refilled
        ' together in this call.
        DataSet1.Clear()

        ' One TempCon opening serves every query below and is closed at the end of the method.
        TempCon.Open()
        If OldDG.Visible Then
            ' OldDG is unbound before the refill, so it does not show the cleared table while the
            ' new rows load.
            OldDG.DataBindings.Clear()
            OldDG.DataMember = ""
            OldDG.ClearSelection()
            OldDG.DataSource = Nothing
            ' With both flags set, only rows whose Detail is False are listed and IsInvoice is
            ' added. Otherwise every row with Number above 0 is listed.
            If Checks(2) And Checks(3) Then
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [Code], [IsInvoice] FROM [" & TableName1 & "] Where [Detail] = False" & TSFilter & " Order By [Number]", TempCon)
            Else
                DataRc = New OleDb.OleDbDataAdapter("SELECT [Number], " & STable & ", [NumInv], [Code] FROM [" & TableName1 & "] Where [Number] > 0" & TSFilter & " Order By [Number]", TempCon)
            End If
            DataRc.Fill(DataSet1, TableName1)
            OldDG.DataSource = DataSet1
            OldDG.DataMember = TableName1
            ' Widths and Caption2 captions are applied by index from the lists that Get_Fields
            ' built.
            Call Flex_Size_Caption(OldDG, Field_List, Caption2_List, Width_List)
            ' When Users_Check(11) is clear, Serial is shown two places right and Qty one place
            ' right of their data positions. Only DisplayIndex changes, so W1 and W2 still address
            ' the bound columns.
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
        ' S_Enabled runs after binding because it reads DG.RowCount.
        Call S_Enabled()
        Call Flex_Size_Caption(DG, Field_List, Caption2_List, Width_List)
        If Not Users_Check(11) Then
            DG.Columns(W1).DisplayIndex = W1 + 2
            DG.Columns(W2).DisplayIndex = W2 + 1
        End If
        If DG.RowCount > 0 Then
            ' The balance comes from Rased and SRased of the last row. Because the query orders by
            ' Number, that is the row with the highest Number.
            Rased.Text = "الرصيد : " & DataSet1.Tables.Item(TableName).Rows(DataSet1.Tables.Item(TableName).Rows.Count - 1).Item("Rased").ToString & " " & DataSet1.Tables.Item(TableName).Rows(DataSet1.Tables.Item(TableName).Rows.Count - 1).Item("SRased").ToString
            ' When SMoney's text equals this exact string, each amount is scaled by SolM before
            ' summing. For example, Maden 100 with SolM 4 adds 400 when Users_Check(33) is set,
            ' and 25 otherwise.
            If SMoney.Text = "العملة المستخدمة : مختلفة" Then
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
            ' Val turns an empty sum into 0, and the result is rounded to Users_Digits places, so
            ' 1234.5678 with 2 digits shows 1234.57. DataSet2 is cleared so the next Fill does not
            ' append a second row after Rows(0).
            Maden.Text = "مجموع مدين : " & Math.Round(Val(DataSet2.Tables.Item(TableName).Rows(0).Item("SMaden").ToString), Users_Digits)
            Daen.Text = "مجموع دائن : " & Math.Round(Val(DataSet2.Tables.Item(TableName).Rows(0).Item("SDaen").ToString), Users_Digits)
            DataSet2.Clear()
        Else
            ' With no rows, all three labels are reset to zero.
            Rased.Text = "الرصيد : 0"
            Maden.Text = "مجموع مدين : 0"
            Daen.Text = "مجموع دائن : 0"
        End If
        TempCon.Close()
        Me.Cursor = Cursors.Default
    End Sub 'FlexRef
    'End Refresh

    Private Sub New_Ref()
        On Error Resume Next

        Me.Cursor = Cursors.WaitCursor
        NewDG.DataBindings.Clear()
        TempCon.Open()
        NewDG.DataMember = ""
        NewDG.ClearSelection()
        NewDG.DataSource = Nothing

        ' DataSet3 is emptied so NewDG shows only the rows for the clicked header.
        DataSet3.Clear()
        ' Index is still 1 when the click came from OldDG, so its table TableName1 is read.
        ' Otherwise TableName is read. The rows match NumInv = T_NumRec and Code = tNumInv, both
        ' taken from the clicked row.
        If Index = 1 Then
            ' Users_Check(11) selects the column order: Serial before Mensure and Color, and Qty
            ' before Type, or the reverse. The header and width code below addresses columns only
            ' by position.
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
        NewDG.Columns(1).HeaderText = "المستودع"
        NewDG.Columns(2).HeaderText = "المجموعة"
        NewDG.Columns(3).HeaderText = "رمز المادة"
        ' A tNumInv of 9 changes column 4's header and, further down, hides the stock, group, code
        ' and optional columns while widening the price columns.
        If tNumInv = 9 Then
            NewDG.Columns(4).HeaderText = "البيــــــان"
        Else
            NewDG.Columns(4).HeaderText = "إسم المادة"
        End If
        If Users_Check(11) Then
            NewDG.Columns(5).HeaderText = "Serial No"
            NewDG.Columns(6).HeaderText = "القياس"
            NewDG.Columns(7).HeaderText = "اللون"
            NewDG.Columns(8).HeaderText = "الكمية"
            NewDG.Columns(9).HeaderText = "الوحدة"
        Else
            NewDG.Columns(5).HeaderText = "القياس"
            NewDG.Columns(6).HeaderText = "اللون"
            NewDG.Columns(7).HeaderText = "الكمية"
            NewDG.Columns(8).HeaderText = "معدل التحويل"
            NewDG.Columns(9).HeaderText = "ما يعادل"
        End If
        NewDG.Columns(10).HeaderText = "الحسم"
        NewDG.Columns(11).HeaderText = "الضريبة"
        NewDG.Columns(12).HeaderText = "السعر الإفرادي"
        NewDG.Columns(13).HeaderText = "السعر الإجمالي"
        NewDG.Columns(14).HeaderText = "ملاحظات"
        NewDG.Columns(15).HeaderText = "تاريخ الإنتاج"
        NewDG.Columns(16).HeaderText = "تاريخ الصلاحية"
        ' Column 0 (Number) and column 17 (Detail) are always hidden. Column 4 takes the remaining
        ' width.
        NewDG.Columns(0).Visible = False
        If Checks(5) And tNumInv <> 9 Then
            NewDG.Columns(1).Width = 100
        Else
            NewDG.Columns(1).Visible = False
        End If
        If Checks(4) And tNumInv <> 9 Then
            NewDG.Columns(2).Width = 100
        Else
            NewDG.Columns(2).Visible = False
        End If
        If tNumInv <> 9 Then
            NewDG.Columns(3).Width = 100
        Else
            NewDG.Columns(3).Visible = False
        End If
        If Users_Check(11) Then
            If Checks(9) And tNumInv <> 9 Then
                NewDG.Columns(5).Width = 100
            Else
                NewDG.Columns(5).Visible = False
            End If
            If Checks(7) And tNumInv <> 9 Then
                NewDG.Columns(6).Width = 100
            Else
                NewDG.Columns(6).Visible = False
            End If
            If Checks(8) And tNumInv <> 9 Then
                NewDG.Columns(7).Width = 100
            Else
                NewDG.Columns(7).Visible = False
            End If
            If tNumInv <> 9 Then
                NewDG.Columns(8).Width = 70
                NewDG.Columns(9).Width = 60
            Else
                NewDG.Columns(8).Width = 100
                NewDG.Columns(9).Visible = False
            End If
        Else
            If Checks(7) And tNumInv <> 9 Then
                NewDG.Columns(5).Width = 100
            Else
                NewDG.Columns(5).Visible = False
            End If
            If Checks(8) And tNumInv <> 9 Then
                NewDG.Columns(6).Width = 100
            Else
                NewDG.Columns(6).Visible = False
            End If
            If tNumInv <> 9 Then
                NewDG.Columns(7).Width = 70
            Else
                NewDG.Columns(7).Visible = False
            End If
            If tNumInv <> 9 Then
                NewDG.Columns(8).Width = 60
                NewDG.Columns(9).Width = 70
            Else
                NewDG.Columns(9).Width = 100
                NewDG.Columns(8).Visible = False
            End If
        End If
        If Users_Check(20) And tNumInv <> 9 Then
            NewDG.Columns(10).Width = 60
        Else
            NewDG.Columns(10).Visible = False
        End If
        If Users_Check(17) And tNumInv <> 9 Then
            NewDG.Columns(11).Width = 60
        Else
            NewDG.Columns(11).Visible = False
        End If
        If tNumInv <> 9 Then
            NewDG.Columns(12).Width = 80
            NewDG.Columns(13).Width = 80
        Else
            NewDG.Columns(12).Width = 100
            NewDG.Columns(13).Width = 110
        End If
        ' The note column is 110 wide normally, 150 when tNumInv is 9, and hidden whenever
        ' Checks(12) is clear.
        If Checks(12) And tNumInv <> 9 Then
            NewDG.Columns(14).Width = 110
        Else
            If Checks(12) And tNumInv = 9 Then
                NewDG.Columns(14).Width = 150
            Else
                NewDG.Columns(14).Visible = False
            End If
        End If
        ' The two date columns are shown or hidden together.
        If Checks(11) And tNumInv <> 9 Then
            NewDG.Columns(15).Width = 90
            NewDG.Columns(16).Width = 90
        Else
            NewDG.Columns(15).Visible = False
            NewDG.Columns(16).Visible = False
        End If
        NewDG.Columns(17).Visible = False
        NewDG.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        TempCon.Close()
        Me.Cursor = Cursors.Default
        ' Focus moves to NewDG so the user can scroll the detail rows straight away.
        NewDG.Focus()
    End Sub

#End Region

#Region "   Form Event"

    Private Sub FrmINA1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' F5 hides NewDG before refreshing, because its rows belong to a header row that the
        ' refresh rebinds.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        ElseIf e.KeyCode = Keys.F5 Then
            NewDG.Visible = False
            Call Flex_Ref()
        End If
    End Sub

    Private Sub FrmINA1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' OldDG's visibility is set from Checks(19) before Flex_Ref, because it decides whether
        ' TableName1 is queried here and dropped on close.
        NewDG.Visible = False
        OldDG.Visible = Checks(19)
        TSFilter = ""
        TableName = TTi
        TableName1 = TTi1
        Call Auto_Size()
        ' The &= appends to the label text already there, giving a prefix followed by the value.
        SMoney.Text &= tCodeR
        AMoney.Text &= tMoney
        ' NumCode is taken before any dialog or click changes T_NumRec.
        NumCode = T_NumRec
        Call Flex_Ref()
        SName.Text &= tCode & " - " & tName
        Me.Text = "حركة مورد محدد - خلال الفترة من " & F_Date & " ولغاية " & T_Date
    End Sub

    Private Sub FrmINA1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A State of 1 means the ADO connection is open, so it is closed before being reopened on
        ' Temp.mdb.
        If dbTemp.State = 1 Then dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        dbTemp.Execute("Drop table [" & TableName & "]")
        ' TableName1 is dropped only when OldDG is visible, the same condition under which Load
        ' used it.
        If OldDG.Visible Then dbTemp.Execute("Drop table [" & TableName1 & "]")
        dbTemp.Close()
        DataSet1.Clear()
        DataSet3.Clear()
    End Sub

#End Region

#Region "   Button Event"

    Private Sub P01_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P01.Click
        Me.Close()
    End Sub 'P01_Click

    Private Sub P02_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles P02.Click
        ' T_NumRec is set to 14 before the filter dialog opens. SFilter is applied and the grids
        ' refreshed only when PassGo comes back true.
        T_NumRec = 14
        NewDG.Visible = False
        FrmFilterA.ShowDialog(Me)
        If PassGo Then
            TSFilter = SFilter
            Call Flex_Ref()
        End If
    End Sub 'P02_Click

    Private Sub P06_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P06.Click
        ' Header and Footer are shared values read by ClassPrinterA. The totals footer is printed
        ' only for DG, since the labels total DG's table.
        Header = "كشف " & SName.Text & " - خلال الفترة من " & F_Date & " ولغاية " & T_Date
        If Index = 0 Then
            Footer = Maden.Text & "   " & Daen.Text & "   " & Rased.Text
            Call ClassPrinterA.Print_DataGridView(DG)
        ElseIf Index = 1 Then
            Footer = ""
            Call ClassPrinterA.Print_DataGridView(OldDG)
        ElseIf Index = 2 Then
            Footer = ""
            Call ClassPrinterA.Print_DataGridView(NewDG)
        End If
    End Sub 'P06_Click

    Private Sub P07_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P07.Click
        NewDG.Visible = False
        Call Flex_Ref()
    End Sub

    Private Sub P08_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P08.Click
        ' After the dialog returns PassGo, the four lists are rebuilt before Flex_Ref applies them
        ' again.
        T_NumRec = 14
        NewDG.Visible = False
        FrmFixedA.ShowDialog(Me)
        If PassGo Then
            Call Get_Fields()
            Call Flex_Ref()
        End If
    End Sub

    Private Sub P09_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P09.Click
        ' The grid last selected, according to Index, is handed to ExpExcelA before the dialog
        ' opens.
        If Index = 0 Then
            ExpExcelA.DG = DG
            ExpExcelA.ShowDialog(Me)
        ElseIf Index = 1 Then
            ExpExcelA.DG = OldDG
            ExpExcelA.ShowDialog(Me)
        ElseIf Index = 2 Then
            ExpExcelA.DG = NewDG
            ExpExcelA.ShowDialog(Me)
        End If
    End Sub

    Private Sub P10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P10.Click
        On Error Resume Next
        Dim FrmAN1 As New FrmANA1
        ' T_NumRec is restored from NumCode before FrmANA1 opens. Users_Check(10) chooses between
        ' a modeless and a modal window.
        New_Edit(0) = Users_CheckL(2)
        T_NumRec = NumCode
        GSearch(0) = ""
        If Users_Check(10) Then
            FrmAN1.Show(Me)
        Else
            FrmAN1.ShowDialog(Me)
        End If
    End Sub

    Private Sub P12_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles P12.Click
        On Error Resume Next
        Dim DataSet As New DataSet
        Dim RS As New ADODB.Recordset

        If dbTemp.State = 1 Then dbTemp.Close()
        ' The report tables in Report.mdb are emptied first, so each report holds only this run's
        ' rows.
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Report\Report.mdb")
        dbTemp.Execute("Delete * From ACC_A")
        dbTemp.Execute("Delete * From [Save]")
        dbTemp.Execute("Delete * From FrmAN2")
        ' A single Save row stores the date range and the current label texts for the report
        ' header and footer. It is written only when Open_Rec returns False.
        If Open_Rec(dbTemp, RS, "Select * From [Save]") = False Then
            RS.AddNew()
            RS.Fields("FDate").Value = F_Date
            RS.Fields("TDate").Value = T_Date
            RS.Fields("SMoney").Value = SMoney.Text
            RS.Fields("AMoney").Value = AMoney.Text
            RS.Fields("SName").Value = SName.Text
            RS.Fields("Text01").Value = Maden.Text
            RS.Fields("Text02").Value = Daen.Text
            RS.Fields("Text03").Value = Rased.Text
            RS.Update()
        End If

        ' The ACC_A row with Number equal to NumCode is read and copied field by field as text
        ' into the report database. Only Rows(0) is used.
        Call Read_To_DataSet("SELECT * FROM [ACC_A] Where [Number] = " & NumCode, "ACC_A", DataSet)
        If Open_Rec(dbTemp, RS, "Select * From ACC_A") = False Then
            RS.AddNew()
            RS.Fields("Number").Value = NumCode
            RS.Fields("Code").Value = DataSet.Tables("ACC_A").Rows(0).Item("Code").ToString
            RS.Fields("Name").Value = DataSet.Tables("ACC_A").Rows(0).Item("Name").ToString
            RS.Fields("CodeR").Value = DataSet.Tables("ACC_A").Rows(0).Item("CodeR").ToString
            RS.Fields("NameR").Value = DataSet.Tables("ACC_A").Rows(0).Item("NameR").ToString
            RS.Fields("Mos").Value = DataSet.Tables("ACC_A").Rows(0).Item("Mos").ToString
            RS.Fields("NoName").Value = DataSet.Tables("ACC_A").Rows(0).Item("NoName").ToString
            RS.Fields("SNoName").Value = DataSet.Tables("ACC_A").Rows(0).Item("SNoName").ToString
            RS.Fields("SNoNameE").Value = DataSet.Tables("ACC_A").Rows(0).Item("SNoNameE").ToString
            RS.Fields("NameKh").Value = DataSet.Tables("ACC_A").Rows(0).Item("NameKh").ToString
            RS.Fields("NameKhE").Value = DataSet.Tables("ACC_A").Rows(0).Item("NameKhE").ToString
            RS.Fields("Maden").Value = DataSet.Tables("ACC_A").Rows(0).Item("Maden").ToString
            RS.Fields("Daen").Value = DataSet.Tables("ACC_A").Rows(0).Item("Daen").ToString
            RS.Fields("Sol").Value = DataSet.Tables("ACC_A").Rows(0).Item("Sol").ToString
            RS.Fields("Bak").Value = DataSet.Tables("ACC_A").Rows(0).Item("Bak").ToString
            RS.Fields("Rased").Value = DataSet.Tables("ACC_A").Rows(0).Item("Rased").ToString
            RS.Fields("SRased").Value = DataSet.Tables("ACC_A").Rows(0).Item("SRased").ToString
            RS.Fields("SRasedE").Value = DataSet.Tables("ACC_A").Rows(0).Item("SRasedE").ToString
            RS.Fields("Money").Value = DataSet.Tables("ACC_A").Rows(0).Item("Money").ToString
            RS.Fields("RMoney").Value = DataSet.Tables("ACC_A").Rows(0).Item("RMoney").ToString
            RS.Fields("Kind").Value = DataSet.Tables("ACC_A").Rows(0).Item("Kind").ToString
            RS.Fields("KindE").Value = DataSet.Tables("ACC_A").Rows(0).Item("KindE").ToString
            RS.Fields("KindR").Value = DataSet.Tables("ACC_A").Rows(0).Item("KindR").ToString
            RS.Fields("Note").Value = DataSet.Tables("ACC_A").Rows(0).Item("Note").ToString
            RS.Fields("Nationality").Value = DataSet.Tables("ACC_A").Rows(0).Item("Nationality").ToString
            RS.Fields("Phone1").Value = DataSet.Tables("ACC_A").Rows(0).Item("Phone1").ToString
            RS.Fields("Phone2").Value = DataSet.Tables("ACC_A").Rows(0).Item("Phone2").ToString
            RS.Fields("Phone3").Value = DataSet.Tables("ACC_A").Rows(0).Item("Phone3").ToString
            RS.Fields("Fax").Value = DataSet.Tables("ACC_A").Rows(0).Item("Fax").ToString
            RS.Fields("Identity").Value = DataSet.Tables("ACC_A").Rows(0).Item("Identity").ToString
            RS.Fields("EMail").Value = DataSet.Tables("ACC_A").Rows(0).Item("EMail").ToString
            RS.Fields("Web").Value = DataSet.Tables("ACC_A").Rows(0).Item("Web").ToString
            RS.Fields("Addr1").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr1").ToString
            RS.Fields("Addr2").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr2").ToString
            RS.Fields("Addr3").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr3").ToString
            RS.Fields("Addr4").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr4").ToString
            RS.Fields("Addr5").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr5").ToString
            RS.Fields("Addr6").Value = DataSet.Tables("ACC_A").Rows(0).Item("Addr6").ToString
            RS.Fields("TSale").Value = DataSet.Tables("ACC_A").Rows(0).Item("TSale").ToString
            RS.Fields("TSaleE").Value = DataSet.Tables("ACC_A").Rows(0).Item("TSaleE").ToString
            RS.Fields("Discount").Value = DataSet.Tables("ACC_A").Rows(0).Item("Discount").ToString
            RS.Fields("Gift").Value = DataSet.Tables("ACC_A").Rows(0).Item("Gift").ToString
            RS.Fields("TPay").Value = DataSet.Tables("ACC_A").Rows(0).Item("TPay").ToString
            RS.Fields("TPayE").Value = DataSet.Tables("ACC_A").Rows(0).Item("TPayE").ToString
            RS.Fields("Day").Value = DataSet.Tables("ACC_A").Rows(0).Item("Day").ToString
            RS.Fields("PayPer").Value = DataSet.Tables("ACC_A").Rows(0).Item("PayPer").ToString
            RS.Update()
        End If
        RS.Close()
        DataSet.Clear()

        dbTemp.Close()
        dbTemp.Open("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & Application.StartupPath & "\Temp\Temp.mdb")
        ' Rows are copied through Jet's IN clause from the temporary table of the selected grid
        ' into FrmAN2 in Report.mdb. The copy uses TableName1 only when Index is 1, so Index 2
        ' also copies TableName.
        If Index = 1 Then
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TableName1 & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        Else
            dbTemp.Execute("INSERT INTO FrmAN2 IN '" & Application.StartupPath & "\Report\Report.mdb' SELECT * FROM [" & TableName & "] Where [Number] > 0" & TSFilter & " Order By [Number]")
        End If
        dbTemp.Close()

        ReportCon.Open()
        ' All three report tables are loaded into DataReportSet under the names the report reads.
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM ACC_A", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "ACC_A")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [FrmAN2]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "FrmAN2")
        DataReportAdapter = New OleDb.OleDbDataAdapter("SELECT * FROM [Save]", ReportCon)
        DataReportAdapter.Fill(DataReportSet, "Save")
        ReportCon.Close()

        ' The report number passed is 12 when Checks(2) is clear and 13 when it is set.
        ' DataReportSet is then cleared so the next report starts empty.
        If Checks(2) = False Then
            Call ClassReportA.Print_Crystal(DataReportSet, 12, False)
        Else
            Call ClassReportA.Print_Crystal(DataReportSet, 13, False)
        End If
        DataReportSet.Clear()
    End Sub

    Private Sub Open_Form()
        On Error Resume Next
        ' NumInv and Code are found by counting back from the last column. With IsInvoice present
        ' in a 10-column grid, Code is column 8 and NumInv column 7. Without it, they are the last
        ' two columns.
        If Checks(2) And Checks(3) Then
            tNumInv = (DG.Item(DG.ColumnCount - 2, DG.CurrentRow.Index).Value)
            T_NumRec = (DG.Item(DG.ColumnCount - 3, DG.CurrentRow.Index).Value)
        Else
            tNumInv = (DG.Item(DG.ColumnCount - 1, DG.CurrentRow.Index).Value)
            T_NumRec = (DG.Item(DG.ColumnCount - 2, DG.CurrentRow.Index).Value)
        End If
        tNoInv = (DG.Item(W3, DG.CurrentRow.Index).Value)
        ' Code 2 or 4 opens FrmQNA1 when SNumInv is empty and FrmQNA2 otherwise, each after
        ' setting its Is_Save and New_Edit slots. Code 7 opens FrmSNA14 only when NoInv equals
        ' this exact text. Other codes open nothing.
        Select Case tNumInv
            Case 2, 4
                If DG.Item(W4, DG.CurrentRow.Index).Value = "" Then
                    Dim FrmQN1 As New FrmQNA1
                    Is_Save(12) = False
                    New_Edit(12) = Users_CheckL(32)
                    If Users_Check(10) Then
                        FrmQN1.Show(Me)
                    Else
                        FrmQN1.ShowDialog(Me)
                    End If
                Else
                    Dim FrmQN2 As New FrmQNA2
                    Is_Save(21) = False
                    New_Edit(21) = Users_CheckL(22)
                    If Users_Check(10) Then
                        FrmQN2.Show(Me)
                    Else
                        FrmQN2.ShowDialog(Me)
                    End If
                End If
            Case 7
                If tNoInv = "إدخال" Then
                    Dim FrmS14 As New FrmSNA14
                    New_Edit(13) = Users_CheckL(52)
                    Is_Save(13) = False
                    GSearch(3) = ""
                    If Users_Check(10) Then
                        FrmS14.Show(Me)
                    Else
                        FrmS14.ShowDialog(Me)
                    End If
                End If
        End Select
    End Sub

    Private Sub DG_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DG.KeyDown
        If e.KeyCode = Keys.Enter And DG.RowCount > 0 Then
            ' Suppressing the key stops Enter from moving to the next row, so CurrentRow is still
            ' the row being opened.
            e.SuppressKeyPress = True
            Open_Form()
        End If
    End Sub

    Private Sub DG_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellDoubleClick
        If DG.RowCount > 0 Then Call Open_Form()
    End Sub

    Private Sub DG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DG.CellClick
        Dim Ucell As DataGridViewCell
        Dim RCell As Rectangle

        ' Any click on DG resets Index to 0 and hides NewDG. Details are shown only for a flagged
        ' IsInvoice cell in the last column of a data row.
        Index = 0
        NewDG.Visible = False
        If e.ColumnIndex = DG.ColumnCount - 1 And Checks(2) And Checks(3) And e.RowIndex >= 0 Then
            If DG.Item(DG.ColumnCount - 1, e.RowIndex).Value Then
                Ucell = DG.CurrentCell
                RCell = DG.GetCellDisplayRectangle(Ucell.ColumnIndex, Ucell.RowIndex, True)
                ' NewDG is placed just under the clicked cell and pulled up if it would pass DG's
                ' bottom. For example, with DG.Top 100, cell top 300 and height 22, Top becomes
                ' 422. If NewDG is 200 tall and DG's bottom is 500, 622 exceeds 500, so Top
                ' becomes 300.
                NewDG.Top = RCell.Top + DG.Top + RCell.Height
                If NewDG.Bottom > DG.Bottom Then NewDG.Top = DG.Top + DG.Height - NewDG.Height
                tNumInv = (DG.Item(DG.ColumnCount - 2, e.RowIndex).Value)
                T_NumRec = (DG.Item(DG.ColumnCount - 3, e.RowIndex).Value)
                ' New_Ref runs while Index is still 0, so it reads TableName. Index becomes 2 only
                ' afterwards.
                NewDG.Visible = True
                Call New_Ref()
                Index = 2
            End If
        End If
    End Sub 'DG_CellClick
    Private Sub OldDG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles OldDG.CellClick
        Dim Ucell As DataGridViewCell
        Dim RCell As Rectangle

        ' Index is set to 1 before New_Ref runs so that it reads TableName1. The overflow check
        ' still uses DG's bottom as the limit.
        Index = 1
        NewDG.Visible = False
        If e.ColumnIndex = OldDG.ColumnCount - 1 And Checks(2) And Checks(3) And e.RowIndex >= 0 Then
            If OldDG.Item(OldDG.ColumnCount - 1, e.RowIndex).Value Then
                Ucell = OldDG.CurrentCell
                RCell = OldDG.GetCellDisplayRectangle(Ucell.ColumnIndex, Ucell.RowIndex, True)
                NewDG.Top = RCell.Top + OldDG.Top + RCell.Height
                If NewDG.Bottom > DG.Bottom Then NewDG.Top = DG.Top + DG.Height - NewDG.Height
                tNumInv = (OldDG.Item(OldDG.ColumnCount - 2, e.RowIndex).Value)
                T_NumRec = (OldDG.Item(OldDG.ColumnCount - 3, e.RowIndex).Value)
                NewDG.Visible = True
                Call New_Ref()
                Index = 2
            End If
        End If
    End Sub 'OldDG_CellClick

    Private Sub NewDG_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles NewDG.CellClick
        ' Clicking the detail grid makes it the target for printing and export.
        Index = 2
    End Sub 'NewDG_CellClick

#End Region

#Region "   Format Flex"

    ''' <summary>
    ''' One handler serves both grids and sets the row colours of DG and OldDG on every formatted
    ''' cell.
    ''' </summary>
    Private Sub DG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles DG.CellFormatting, OldDG.CellFormatting
        DG.DefaultCellStyle.BackColor = Color.PaleTurquoise
        OldDG.DefaultCellStyle.BackColor = Color.PaleTurquoise
        DG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
        OldDG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub

    Private Sub NewDG_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles NewDG.CellFormatting
        ' NewDG alternates yellow and white rows, which sets it apart from the turquoise and white
        ' grids behind it.
        NewDG.DefaultCellStyle.BackColor = Color.Yellow
        NewDG.AlternatingRowsDefaultCellStyle.BackColor = Color.White
    End Sub


#End Region

End Class
